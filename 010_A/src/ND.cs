using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Text and image layout for the skins: DrawText flags for an alignment, an image drawn
    /// aligned (greyed when disabled), an image placed beside text, and a DrawEdge of the skin's
    /// own colours.
    /// </summary>
    internal static class ND
    {
        private const int ImageGap = 2;

        /// <summary>Draws an image aligned in bounds, greyed when not enabled.</summary>
        public static void F(QJ canvas, Image image, DJ bounds, ContentAlignment alignment, bool enabled)
        {
            DJ target = new DJ(image.Width, image.Height);
            target.GB(bounds, alignment);
            using (Graphics graphics = canvas.T(false))
            {
                if (enabled)
                {
                    graphics.DrawImage(image, (Rectangle)target);
                }
                else
                {
                    ControlPaint.DrawImageDisabled(graphics, image, target.IB, target.KB, Color.Empty);
                }
            }
        }

        /// <summary>
        /// Places an image beside the text as the relation says, draws it, and narrows the text
        /// bounds to what is left; returns the DrawText alignment flags of the text.
        /// </summary>
        public static uint G(QJ canvas, Image image, Rectangle imageBounds, ContentAlignment imageAlign, string text, FJ font, ContentAlignment textAlign, ref DJ textBounds, TextImageRelation relation, bool enabled)
        {
            if (image != null)
            {
                DJ area = imageBounds;
                int width = image.Width + ImageGap;
                int height = image.Height + ImageGap;
                if (!string.IsNullOrEmpty(text))
                {
                    switch (relation)
                    {
                    case TextImageRelation.ImageBeforeText:
                        area = new DJ(textBounds.IB, textBounds.KB, textBounds.IB + image.Width, textBounds.MB);
                        textBounds.IB += width;
                        break;
                    case TextImageRelation.TextBeforeImage:
                        area = new DJ(textBounds.LB - image.Width, textBounds.KB, textBounds.LB, textBounds.MB);
                        textBounds.LB -= width;
                        break;
                    case TextImageRelation.ImageAboveText:
                        area = new DJ(textBounds.IB, textBounds.KB, textBounds.LB, textBounds.KB + image.Height);
                        textBounds.KB += height;
                        break;
                    case TextImageRelation.TextAboveImage:
                        area = new DJ(textBounds.IB, textBounds.MB - image.Height, textBounds.LB, textBounds.MB);
                        textBounds.MB -= height;
                        break;
                    }
                }
                F(canvas, image, area, imageAlign, enabled);
            }
            return K(textAlign);
        }

        /// <summary>
        /// DrawEdge with the skin's colours: the outer ring (edge bits 1 raised, 2 sunken), then
        /// the inner ring (4 raised, 8 sunken), on the sides flags names (1 left, 2 top, 4 right,
        /// 8 bottom); 0x800 fills the middle and 0x2000 leaves bounds at the area inside.
        /// </summary>
        public static void H(IntPtr hdc, GJ fill, SI[] pens, ref DJ bounds, int edge, int flags)
        {
            DJ area = bounds;
            if ((edge & 3) != 0)
            {
                bool raised = (edge & 1) != 0;
                Ring(hdc, area, raised ? pens[1] : pens[2], raised ? pens[2] : pens[1], flags);
                area.Q(1);
            }
            if ((edge & 12) != 0)
            {
                bool raised = (edge & 4) != 0;
                Ring(hdc, area, raised ? pens[0] : pens[3], raised ? pens[3] : pens[0], flags);
                area.Q(1);
            }
            if ((flags & 0x800) != 0)
            {
                CD.WB rect = global::A.J.N(area);
                CD.A(hdc, ref rect, fill.H);
            }
            if ((flags & 0x2000) != 0)
            {
                bounds = area;
            }
        }

        /// <summary>DrawText flags of an alignment: horizontal (left, centre, right) and vertical (top, centre, bottom).</summary>
        public static uint K(ContentAlignment alignment)
        {
            uint flags = 0;
            switch (alignment)
            {
            case ContentAlignment.TopCenter:
            case ContentAlignment.MiddleCenter:
            case ContentAlignment.BottomCenter:
                flags |= 1u;
                break;
            case ContentAlignment.TopRight:
            case ContentAlignment.MiddleRight:
            case ContentAlignment.BottomRight:
                flags |= 2u;
                break;
            }
            switch (alignment)
            {
            case ContentAlignment.MiddleLeft:
            case ContentAlignment.MiddleCenter:
            case ContentAlignment.MiddleRight:
                flags |= 4u;
                break;
            case ContentAlignment.BottomLeft:
            case ContentAlignment.BottomCenter:
            case ContentAlignment.BottomRight:
                flags |= 8u;
                break;
            }
            return flags;
        }

        /// <summary>Readable name (DrawTextFormat) of K.</summary>
        public static uint FromAlignment(ContentAlignment alignment) => K(alignment);

        private static void Ring(IntPtr hdc, DJ area, SI topLeft, SI bottomRight, int flags)
        {
            IntPtr old = CD.M(hdc, topLeft.G);
            if ((flags & 1) != 0)
            {
                CD.K(hdc, area.IB, area.MB - 1, IntPtr.Zero);
                CD.X(hdc, area.IB, area.KB - 1);
            }
            if ((flags & 2) != 0)
            {
                CD.K(hdc, area.IB, area.KB, IntPtr.Zero);
                CD.X(hdc, area.LB, area.KB);
            }
            CD.M(hdc, bottomRight.G);
            if ((flags & 4) != 0)
            {
                CD.K(hdc, area.LB - 1, area.KB, IntPtr.Zero);
                CD.X(hdc, area.LB - 1, area.MB);
            }
            if ((flags & 8) != 0)
            {
                CD.K(hdc, area.IB, area.MB - 1, IntPtr.Zero);
                CD.X(hdc, area.LB, area.MB - 1);
            }
            CD.M(hdc, old);
        }
    }
}
