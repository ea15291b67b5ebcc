/*
 * Extends D with PK-state drawing, placed by ContentAlignment or filling bounds, colored text
 * drawing, OC laying out an image and text by TextImageRelation while updating textBounds by ref
 * and returning a uint, plain text drawing, and a Size QC.
 */
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    internal interface I : D
    {
        void MC(QJ graphics, DJ bounds, ContentAlignment alignment, PK state);
        void WB(QJ graphics, DJ bounds, PK state);
        void NC(QJ graphics, string text, DJ bounds, FJ font, uint format, TI color, PK state);
        uint OC(QJ graphics, Image image, Rectangle imageBounds, ContentAlignment imageAlign, string text, FJ font, ContentAlignment textAlign, ref DJ textBounds, TextImageRelation relation, bool flag);
        void PC(QJ graphics, string text, DJ bounds, FJ font, uint format);
        Size QC { get; }
    }
}
