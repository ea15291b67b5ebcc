/*
 * Glyph kinds, with Undefined at -1, then None, ImageGlyph and FontGlyph from zero.
 */
namespace TelsaNex.VisualStyles;

internal enum GlyphType
{
    Undefined = -1,
    None,
    ImageGlyph,
    FontGlyph
}
