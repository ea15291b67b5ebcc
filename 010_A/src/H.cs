/*
 * Extends D with QK-state text and background drawing, plus a bool LC property.
 */
namespace A
{
    internal interface H : D
    {
        void JC(QJ graphics, string text, DJ bounds, FJ font, uint format, TI color, QK state, GJ brush);
        void KC(QJ graphics, DJ bounds, QK state);
        bool LC { get; }
    }
}
