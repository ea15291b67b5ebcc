/*
 * Image layout direction, with Undefined at -1, Vertical at zero and Horizontal at one.
 */
namespace TelsaNex.VisualStyles;

internal enum ImageLayout
{
    Undefined = -1,
    Vertical,
    Horizontal
}
