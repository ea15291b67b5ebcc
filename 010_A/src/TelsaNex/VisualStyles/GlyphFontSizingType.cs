/*
 * Glyph font sizing modes, with Undefined at -1, then None, Size and DPI.
 */
namespace TelsaNex.VisualStyles;

internal enum GlyphFontSizingType
{
    Undefined = -1,
    None,
    Size,
    DPI
}
