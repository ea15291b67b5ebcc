/*
 * Border shapes, with Undefined at -1 and Rect starting at zero.
 */
namespace TelsaNex.VisualStyles;

internal enum BorderType
{
    Undefined = -1,
    Rect,
    RoundRect,
    Ellipse
}
