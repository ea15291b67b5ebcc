/*
 * Background kinds, with Undefined at -1 ahead of the zero-based values.
 */
namespace TelsaNex.VisualStyles;

internal enum BkgrdType
{
    Undefined = -1,
    ImageFile,
    BorderFill,
    None,
    Transparent
}
