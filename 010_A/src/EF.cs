/*
 * Extends D with border drawing for a WinForms BorderStyle, two drawing calls taking KL states,
 * sixteen read-only TI properties and one GJ property. The interface only declares these members;
 * implementers supply all drawing and every color value.
 */
using System.Windows.Forms;

namespace A
{
    internal interface EF : D
    {
        void VB(QJ graphics, DJ bounds, BorderStyle borderStyle);
        void GF(QJ graphics, DJ bounds, KL state);
        void HF(QJ graphics, DJ bounds, KL state);
        TI IF { get; }
        TI YB { get; }
        TI JF { get; }
        TI KF { get; }
        TI LF { get; }
        TI MF { get; }
        TI NF { get; }
        TI OF { get; }
        TI PF { get; }
        TI QF { get; }
        TI RF { get; }
        TI SF { get; }
        TI TF { get; }
        TI UF { get; }
        TI VF { get; }
        TI WF { get; }
        GJ AC { get; }
    }
}
