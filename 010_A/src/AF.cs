/*
 * Extends D with background drawing, EK part drawing in KL or LL states, and text drawing in KL
 * states.
 */
namespace A
{
    internal interface AF : D
    {
        void KC(QJ graphics, DJ bounds);
        void UE(QJ graphics, DJ bounds, EK part, KL state);
        void NC(QJ graphics, string text, DJ bounds, FJ font, uint format, KL state);
        void VE(QJ graphics, DJ bounds, EK part, LL state);
    }
}
