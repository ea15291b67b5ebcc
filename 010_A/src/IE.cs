/*
 * Extends D with OK-state background and colored text drawing, OC laying out image and text with
 * textBounds updated by ref, plain text drawing, and a bool LC.
 */
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    internal interface IE : D
    {
        void WB(QJ graphics, DJ bounds, OK state);
        void NC(QJ graphics, string text, DJ bounds, FJ font, uint format, TI color, OK state);
        uint OC(QJ graphics, Image image, Rectangle imageBounds, ContentAlignment imageAlign, string text, FJ font, ContentAlignment textAlign, ref DJ textBounds, TextImageRelation relation, bool flag);
        void PC(QJ graphics, string text, DJ bounds, FJ font, uint format);
        bool LC { get; }
    }
}
