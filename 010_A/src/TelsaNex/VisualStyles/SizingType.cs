/*
 * Sizing modes, with Undefined at -1, then TrueSize, Stretch and Tile from zero.
 */
namespace TelsaNex.VisualStyles;

internal enum SizingType
{
    Undefined = -1,
    TrueSize,
    Stretch,
    Tile
}
