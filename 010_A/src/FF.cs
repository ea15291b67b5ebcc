/*
 * Extends D with nine read-only TI properties and declares no methods.
 */
namespace A
{
    internal interface FF : D
    {
        TI YB { get; }
        TI XF { get; }
        TI YF { get; }
        TI ZF { get; }
        TI AG { get; }
        TI BG { get; }
        TI CG { get; }
        TI DG { get; }
        TI EG { get; }
    }
}
