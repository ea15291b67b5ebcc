/*
 * Vertical alignment, with Undefined at -1, then Top, Center and Bottom from zero.
 */
namespace TelsaNex.VisualStyles;

internal enum VertAlign
{
    Undefined = -1,
    Top,
    Center,
    Bottom
}
