/*
 * Extends D with GL-state drawing: background placed by ContentAlignment or filling bounds, text
 * in a TI color, OC laying out image and text by TextImageRelation with textBounds updated by ref,
 * plain text, a GJ and a Size.
 */
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    internal interface JE : D
    {
        void DD(QJ graphics, DJ bounds, ContentAlignment alignment, GL state);
        void WB(QJ graphics, DJ bounds, GL state);
        void NC(QJ graphics, string text, DJ bounds, FJ font, uint format, TI color, GL state);
        uint OC(QJ graphics, Image image, Rectangle imageBounds, ContentAlignment imageAlign, string text, FJ font, ContentAlignment textAlign, ref DJ textBounds, TextImageRelation relation, bool flag);
        void PC(QJ graphics, string text, DJ bounds, FJ font, uint format);
        GJ AC { get; }
        Size QC { get; }
    }
}
