/*
 * Offset anchor positions, with Undefined at -1, then corners, middles and places relative to the
 * caption or last button, from TopLeft at zero to BelowLastButton at thirteen.
 */
namespace TelsaNex.VisualStyles;

internal enum OffsetType
{
    Undefined = -1,
    TopLeft,
    TopRight,
    TopMiddle,
    BottomLeft,
    BottomRight,
    BottomMiddle,
    MiddleLeft,
    MiddleRight,
    LeftOfcaption,
    RightOfCaption,
    LeftOfLastButton,
    RightOfLastButton,
    AboveLastButton,
    BelowLastButton
}
