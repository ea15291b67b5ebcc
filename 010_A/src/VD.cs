/*
 * Paints a WinForms StatusBar entirely through the skin. WM_PAINT and WM_PRINTCLIENT both end in
 * PaintTo, which builds the picture on the skin's canvas and hands it to the target DC at the end.
 * WM_ERASEBKGND is answered without drawing. PaintTo draws the background, then one pane per panel
 * or a single pane for the simple text, then the size grip. UJ creates a private font copy for the
 * pane text and VJ disposes it.
 */
using System;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Skin of a StatusBar: the skin's status background, its panes (one per panel, or one for
    /// the simple text) with their text, and the size grip.
    /// </summary>
    internal sealed class VD : L
    {
        private const int WM_PAINT = 0x0F;
        private const int WM_ERASEBKGND = 0x14;
        private const int WM_PRINTCLIENT = 0x318;
        private const uint SB_GETRECT = 0x40A;
        private const uint TextFormat = 0x24;

        private StatusBar statusBar;
        private EB skin;
        /// <summary>
        /// Null unless the status bar had a font other than Control.DefaultFont when UJ ran; NC
        /// then receives null.
        /// </summary>
        private FJ font;

        public VD(StatusBar statusBar) : base(statusBar)
        {
            this.statusBar = statusBar;
        }

        protected override void QJ(ref Message m)
        {
            switch (m.Msg)
            {
            case WM_PAINT:
                this.OnPaint(ref m);
                return;
            case WM_ERASEBKGND:
                // Reports the background as erased without drawing anything, leaving all drawing
                // to PaintTo.
                m.Result = new IntPtr(1);
                return;
            case WM_PRINTCLIENT:
                if (m.WParam != IntPtr.Zero)
                {
                    this.PaintTo(m.WParam, global::A.J.Y(this.OJ));
                }
                m.Result = IntPtr.Zero;
                return;
            }
            base.QJ(ref m);
        }

        public override object GJ
        {
            get => this.skin;
            set
            {
                this.skin = (EB)value;
                base.GJ = value;
            }
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
            // This is a reference comparison: only the DefaultFont object itself is skipped, so a
            // distinct font with equal settings still gets its own FJ.
            if (!object.ReferenceEquals(this.statusBar.Font, Control.DefaultFont))
            {
                this.font = new FJ(this.statusBar.Font);
            }
            this.YJ();
        }

        protected override void VJ(IntPtr handle)
        {
            base.VJ(handle);
            if (this.font != null)
            {
                this.font.Dispose();
                this.font = null;
            }
            this.YJ();
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
                this.statusBar = null;
            }
            base.RJ(disposing);
        }

        private void OnPaint(ref Message m)
        {
            // A DC already in wParam is painted over the full client bounds. Otherwise the DC and
            // clip come from the paint structure, and CD.yq is called whether or not clip.J allows
            // drawing.
            if (m.WParam != IntPtr.Zero)
            {
                this.PaintTo(m.WParam, global::A.J.Y(this.OJ));
            }
            else
            {
                CD.KC paint;
                IntPtr hdc = CD.A(m.HWnd, out paint);
                DJ clip = global::A.J.M(paint.fr);
                if (clip.J)
                {
                    this.PaintTo(hdc, clip);
                }
                CD.yq(m.HWnd, ref paint);
            }
            m.Result = IntPtr.Zero;
        }

        private void PaintTo(IntPtr hdc, DJ clip)
        {
            DJ bounds = global::A.J.Y(this.OJ);
            QJ canvas = this.skin.IB(bounds.SB);
            canvas.BB(clip);
            this.skin.KC(canvas, bounds, HL.A);
            if (this.statusBar.ShowPanels)
            {
                for (int i = 0; i < this.statusBar.Panels.Count; i++)
                {
                    CD.WB rect = new CD.WB();
                    // The rectangle of panel i is asked of the native window with SB_GETRECT, so
                    // panes follow the widths the control itself laid out.
                    CD.A(this.OJ, SB_GETRECT, i, ref rect);
                    this.DrawPane(canvas, global::A.J.M(rect), this.statusBar.Panels[i].Text, this.statusBar.Panels[i].Alignment);
                }
            }
            else
            {
                this.DrawPane(canvas, bounds, this.statusBar.Text, HorizontalAlignment.Left);
            }
            if (this.statusBar.SizingGrip)
            {
                // RightToLeft.Yes selects BK.B; anything else, Inherit included, selects BK.A.
                this.skin.YC(canvas, bounds, this.statusBar.RightToLeft == RightToLeft.Yes ? BK.B : BK.A);
            }
            canvas.XB(hdc, clip);
        }

        private void DrawPane(QJ canvas, DJ pane, string text, HorizontalAlignment alignment)
        {
            this.skin.XC(canvas, pane, AK.A, HL.A);
            pane.Q(2);
            // Left adds 0, Center 1 and Right 2 to the base format; for example, a right-aligned
            // panel gets 0x24 | 2 = 0x26.
            uint format = TextFormat | (alignment == HorizontalAlignment.Center ? 1u : alignment == HorizontalAlignment.Right ? 2u : 0u);
            this.skin.NC(canvas, text ?? string.Empty, pane, this.font, format);
        }
    }
}
