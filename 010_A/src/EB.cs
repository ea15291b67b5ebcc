/*
 * Extends D with HL, AK and BK drawing calls, text drawing, and ZC, which returns a DJ for given
 * text.
 */
namespace A
{
    internal interface EB : D
    {
        void KC(QJ s, DJ n, HL wb);
        void XC(QJ s, DJ n, AK yb, HL wb);
        void YC(QJ s, DJ n, BK zb);
        void NC(QJ c, string ac, DJ n, FJ db, uint eb);
        DJ ZC(QJ c, string ac, DJ n, FJ db, uint eb);
    }
}
