/*
 * Skins a UserControl. When the frame layout is measured, UK reads scroll bar visibility from the
 * live window style and the border width from BorderStyle. The frame painter SK draws the border
 * from the skin before the base frame. An erase request is answered by painting the background
 * off-screen and copying it to the request's context. Both paths use the skin stored by the GJ
 * setter.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Skin of a UserControl: its frame (border and scroll bars) from the container part of the
    /// skin, and its background in the skin's colour unless the control has a colour of its own.
    /// </summary>
    internal sealed class SD : NB
    {
        private const int WM_ERASEBKGND = 0x14;
        private const int GWL_STYLE = -16;
        private const int WS_HSCROLL = 0x00100000;
        private const int WS_VSCROLL = 0x00200000;

        private UserControl userControl;
        private QD skin;

        public SD(UserControl userControl) : base(userControl, new LH())
        {
            this.userControl = userControl;
        }

        protected override void QJ(ref Message m)
        {
            // Painted here only when a context is given and DM holds. Otherwise the base handler
            // erases as usual.
            if (m.Msg == WM_ERASEBKGND && m.WParam != IntPtr.Zero && this.DM)
            {
                DJ bounds = global::A.J.W(m.HWnd);
                QJ canvas = this.skin.IB(bounds.SB);
                this.PaintBackground(canvas, bounds);
                canvas.XB(m.WParam, bounds);
                // A non-zero result marks the background as erased, so the default handler does
                // not paint over it.
                m.Result = new IntPtr(1);
                return;
            }
            base.QJ(ref m);
        }

        public override object GJ
        {
            get => this.skin;
            set
            {
                this.skin = (QD)value;
                base.GJ = value;
            }
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
                this.userControl = null;
            }
            base.RJ(disposing);
        }

        protected override void UK(KH layout)
        {
            base.UK(layout);
            // The style is read again on every layout, so changes to the window's scroll styles
            // show at once. For example, a style of 0x00300000 sets both bits and shows both bars.
            int style = global::A.J.D(this.OJ, GWL_STYLE);
            layout.JD.HE = (style & WS_VSCROLL) != 0;
            layout.HD.HE = (style & WS_HSCROLL) != 0;
            // Fixed3D gives a two-pixel border, FixedSingle one pixel and None zero, matching
            // CalcsState's widths.
            layout.OD = this.userControl.BorderStyle == BorderStyle.Fixed3D ? 2 : this.userControl.BorderStyle == BorderStyle.FixedSingle ? 1 : 0;
        }

        protected override void SK(QJ canvas, DJ bounds, IntPtr clip)
        {
            if (this.userControl.BorderStyle != BorderStyle.None)
            {
                // MG.A is used while the control is enabled and MG.B when it is disabled. With no
                // border, only the base frame is drawn.
                this.skin.VB(canvas, bounds, this.userControl.BorderStyle, this.userControl.Enabled ? MG.A : MG.B);
            }
            base.SK(canvas, bounds, clip);
        }

        private void PaintBackground(QJ canvas, DJ bounds)
        {
            TI backColor = new TI(this.userControl.BackColor);
            // Three cases. The Control colour takes the skin's own background from SC. Any other
            // colour for which FB holds takes the skin's brush for that known colour. A plain
            // colour is filled as it is.
            if (backColor.GB == KnownColor.Control)
            {
                this.skin.SC(canvas, bounds, bounds);
            }
            else if (backColor.FB)
            {
                canvas.NB(bounds, ((D)this.skin).KB(backColor.GB));
            }
            else
            {
                canvas.NB(bounds, backColor);
            }
            // A background image is drawn over the fill, placed within the control's display
            // rectangle.
            if (this.userControl.BackgroundImage != null)
            {
                DJ display = this.userControl.DisplayRectangle;
                this.AM(canvas, display, bounds, display.OB);
            }
        }
    }
}
