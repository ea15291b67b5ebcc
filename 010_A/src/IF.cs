/*
 * Interface taking DJ bounds, mapping an EJ item to an int, and exposing DJ values.
 */
namespace A
{
    internal interface IF
    {
        void DD(DJ bounds);
        int ED(EJ item);
        DJ[] FD { get; }
        DJ GD { get; }
    }
}
