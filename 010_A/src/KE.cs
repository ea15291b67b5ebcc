/*
 * Extends D with border drawing and colored text drawing, both in OG states.
 */
using System.Windows.Forms;

namespace A
{
    internal interface KE : D
    {
        void VB(QJ s,DJ n,BorderStyle xb,OG ub);
        void NC(QJ c, string ac, DJ n, FJ db, uint eb, TI jb,OG ub);
    }
}
