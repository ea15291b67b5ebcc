/*
 * Font size levels numbered zero to two, with no Undefined member.
 */
namespace TelsaNex.VisualStyles;

internal enum FontSize
{
    NormalSize,
    LargeFonts,
    ExtraLargeFonts
}
