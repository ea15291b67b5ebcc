/*
 * Paints a native group box entirely through the skin. WM_PAINT and WM_PRINTCLIENT draw through
 * PaintTo, WM_ERASEBKGND is answered without drawing, and text or enabled changes are passed on
 * before ZJ runs. PaintTo clips the canvas to the requested area and calls ZL on it. It then calls
 * JC with the window's J.Q value and a state taken from CD.yx.
 */
using System;

namespace A
{
    /// <summary>
    /// Skin of a native group box (a Button-class window with the group box style): the skin's
    /// group frame and caption over the parent's background.
    /// </summary>
    internal sealed class YD : a
    {
        private const int WM_SETTEXT = 0x0C;
        private const int WM_ENABLE = 0x0A;
        private const int WM_PAINT = 0x0F;
        private const int WM_ERASEBKGND = 0x14;
        private const int WM_PRINTCLIENT = 0x318;
        private const uint TextFormat = 0x110;

        private H skin;

        public YD(IntPtr hWnd) : base(hWnd)
        {
        }

        protected override void QJ(ref a.N message)
        {
            switch (message.ac)
            {
            case WM_PAINT:
                this.OnPaint(ref message);
                break;
            case WM_ERASEBKGND:
                message.D = new IntPtr(1);
                break;
            case WM_PRINTCLIENT:
                if (message.C != IntPtr.Zero)
                {
                    DJ bounds = J.Y(this.OJ);
                    this.PaintTo(message.C, bounds);
                }
                message.D = IntPtr.Zero;
                break;
            case WM_SETTEXT:
            case WM_ENABLE:
                // The base handler runs first, so the window already holds the new text or enabled
                // state when ZJ is called.
                base.QJ(ref message);
                this.ZJ();
                break;
            default:
                base.QJ(ref message);
                break;
            }
        }

        public override object GJ
        {
            get => this.skin;
            set
            {
                this.skin = (H)value;
                base.GJ = value;
            }
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
            this.YJ();
        }

        protected override void VJ(IntPtr handle)
        {
            base.VJ(handle);
            this.YJ();
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
            }
            base.RJ(disposing);
        }

        private void OnPaint(ref a.N message)
        {
            CD.KC paint;
            IntPtr hdc = CD.A(message.A, out paint);
            // Drawing is skipped when clip.J is false, but CD.yq is still called for the CD.A that
            // came before it.
            DJ clip = J.M(paint.fr);
            if (clip.J)
            {
                this.PaintTo(hdc, clip);
            }
            CD.yq(message.A, ref paint);
            message.D = IntPtr.Zero;
        }

        private void PaintTo(IntPtr hdc, DJ clip)
        {
            DJ bounds = J.Y(this.OJ);
            QJ canvas = this.skin.IB(bounds.SB);
            canvas.BB(clip);
            this.ZL(canvas, bounds, clip);
            // CD.yx true gives QK.A, false gives QK.B.
            QK state = CD.yx(this.OJ) ? QK.A : QK.B;
            // JC receives the full bounds rather than the clip, so its layout does not depend on
            // which part of the window is being repainted.
            this.skin.JC(canvas, J.Q(this.OJ), bounds, null, TextFormat, TI.N, state, null);
            canvas.XB(hdc, clip);
        }
    }
}
