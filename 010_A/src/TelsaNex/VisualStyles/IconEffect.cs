/*
 * Icon effects, with Undefined at -1, and None through Alpha running zero to four.
 */
namespace TelsaNex.VisualStyles;

internal enum IconEffect
{
    Undefined = -1,
    None,
    Glow,
    Shadow,
    Pulse,
    Alpha
}
