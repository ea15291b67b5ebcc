/*
 * Extends F and D with one read-only TI and one GJ property.
 */
namespace A
{
    internal interface GF : F, D
    {
        TI YB { get;}
        GJ AC { get;}
    }
}
