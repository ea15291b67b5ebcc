/*
 * Paints a native size box or grip entirely from the skin. WM_PAINT and WM_PRINTCLIENT both go to
 * PaintTo, which draws on the skin's canvas sized to the client bounds and sends it to the DC.
 * WM_ERASEBKGND is answered without drawing.
 */
using System;

namespace A
{
    /// <summary>
    /// Skin of a native size box or size grip (a ScrollBar-class window with SBS_SIZEBOX or
    /// SBS_SIZEGRIP): the skin's scroll bar corner.
    /// </summary>
    internal sealed class WD : a
    {
        private const int WM_PAINT = 0x0F;
        private const int WM_ERASEBKGND = 0x14;
        private const int WM_PRINTCLIENT = 0x318;

        private F skin;

        public WD(IntPtr hWnd) : base(hWnd)
        {
        }

        protected override void QJ(ref a.N message)
        {
            switch (message.ac)
            {
            case WM_PAINT:
                CD.KC paint;
                // No clip test is made here: the full client bounds are redrawn on every WM_PAINT,
                // and CD.yq follows each CD.A.
                IntPtr hdc = CD.A(message.A, out paint);
                this.PaintTo(hdc);
                CD.yq(message.A, ref paint);
                message.D = IntPtr.Zero;
                break;
            case WM_ERASEBKGND:
                message.D = new IntPtr(1);
                break;
            case WM_PRINTCLIENT:
                // A null DC in wParam paints nothing but still returns zero.
                if (message.C != IntPtr.Zero)
                {
                    this.PaintTo(message.C);
                }
                message.D = IntPtr.Zero;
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
                this.skin = (F)value;
                base.GJ = value;
            }
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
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

        private void PaintTo(IntPtr hdc)
        {
            DJ bounds = J.Y(this.OJ);
            QJ canvas = this.skin.IB(bounds.SB);
            // CD.yx on the window picks GK.A when true and GK.B when false.
            this.skin.FC(canvas, bounds, CD.yx(this.OJ) ? GK.A : GK.B);
            canvas.XB(hdc, bounds);
        }
    }
}
