/*
 * Extends D with two UL-state drawing calls and one GJ property.
 */
namespace A
{
    internal interface CF : D
    {
        void BF(QJ graphics, DJ bounds, UL state);
        void CF(QJ graphics, DJ bounds, UL state);
        GJ AC { get; }
    }
}
