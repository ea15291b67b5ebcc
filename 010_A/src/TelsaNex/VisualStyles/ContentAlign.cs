/*
 * Content alignment, with Undefined at -1, then Left, Center and Right from zero.
 */
namespace TelsaNex.VisualStyles;

internal enum ContentAlign
{
    Undefined = -1,
    Left,
    Center,
    Right
}
