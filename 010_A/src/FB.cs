/*
 * Extends D with one border-drawing call taking a WinForms BorderStyle.
 */
using System.Windows.Forms;

namespace A
{
    internal interface FB : D
    {
        void VB(QJ graphics, DJ bounds, BorderStyle borderStyle);
    }
}
