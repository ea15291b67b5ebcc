/*
 * Extends D with drawing in UK and VK states, text drawing in UK states, a GJ property, five TI
 * properties and an int CC.
 */
namespace A
{
    internal interface BF : D
    {
        void VB(QJ graphics, DJ bounds, UK state);
        void GD(QJ graphics, DJ bounds, VK state);
        void NC(QJ graphics, string text, DJ bounds, FJ font, uint format, UK state);
        GJ BC { get; }
        TI WE { get; }
        TI XE { get; }
        TI YE { get; }
        TI ZE { get; }
        TI AF { get; }
        int CC { get; }
    }
}
