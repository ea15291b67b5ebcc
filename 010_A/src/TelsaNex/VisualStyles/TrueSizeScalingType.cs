/*
 * True-size scaling modes, with Undefined at -1, then None, Size and DPI.
 */
namespace TelsaNex.VisualStyles;

internal enum TrueSizeScalingType
{
    Undefined = -1,
    None,
    Size,
    DPI
}
