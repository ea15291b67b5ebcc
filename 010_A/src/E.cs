/*
 * Extends D with TL drawing, drawing for JK parts in UL states, three TI, two GJ and an int.
 */
namespace A
{
    internal interface E : D
    {
        void VB(QJ s, DJ n, TL lb);
        void WB(QJ s, DJ n, JK ob, UL mb);
        TI XB { get;}
        TI YB { get;}
        TI ZB { get;}
        GJ AC { get;}
        GJ BC { get;}
        int CC { get;}
    }
}
