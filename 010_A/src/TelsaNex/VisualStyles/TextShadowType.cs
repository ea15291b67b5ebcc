/*
 * Text shadow modes, with Undefined at -1, then None, Single and Continuous.
 */
namespace TelsaNex.VisualStyles;

internal enum TextShadowType
{
    Undefined = -1,
    None,
    Single,
    Continuous
}
