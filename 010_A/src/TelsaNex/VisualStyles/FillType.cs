/*
 * Fill kinds, with Undefined at -1, and Solid through TileImage running zero to four.
 */
namespace TelsaNex.VisualStyles;

internal enum FillType
{
    Undefined = -1,
    Solid,
    VertGradient,
    HorzGradient,
    RadialGradient,
    TileImage
}
