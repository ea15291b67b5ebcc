/*
 * Image selection modes, with Undefined at -1, then None, Size and DPI.
 */
namespace TelsaNex.VisualStyles;

internal enum ImageSelectType
{
    Undefined = -1,
    None,
    Size,
    DPI
}
