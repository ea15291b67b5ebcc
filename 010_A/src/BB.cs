/*
 * Extends F and D with a clipped drawing call plus TI and GJ properties.
 */
namespace A
{
    internal interface BB : F, D
    {
        void SC(QJ graphics, DJ bounds, DJ clipBounds);
        TI YB { get; }
        GJ AC { get; }
    }
}
