/*
 * Extends F and D with border drawing, PL-state tab drawing for a TabAlignment, and TI and GJ
 * properties.
 */
using System.Windows.Forms;

namespace A
{
    internal interface G : F, D
    {
        void VB(QJ graphics, DJ bounds, BorderStyle borderStyle);
        void IC(QJ graphics, DJ bounds, DJ tabBounds, PL state, TabAlignment alignment);
        TI YB { get; }
        GJ AC { get; }
    }
}
