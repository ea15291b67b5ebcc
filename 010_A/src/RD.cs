/*
 * Paints a native window's background itself. When an erase request carries a non-zero C, it fills
 * the window's bounds on an off-screen canvas from the skin and copies the canvas to C. Every
 * other message goes to the base handler. The handler reads the skin stored by the GJ setter, so
 * that setter has to run first.
 */
using System;

namespace A
{
    /// <summary>
    /// Skin of a native view window of a common dialog: the area around the view's content is
    /// filled with the skin's window colour.
    /// </summary>
    internal sealed class RD : a
    {
        private const int WM_ERASEBKGND = 0x14;

        private D skin;

        public RD(IntPtr hWnd) : base(hWnd)
        {
        }

        protected override void QJ(ref a.N message)
        {
            // With a zero C, the erase request passes to the base handler unchanged.
            if (message.ac == WM_ERASEBKGND && message.C != IntPtr.Zero)
            {
                DJ bounds = J.W(this.OJ);
                QJ canvas = this.skin.IB(bounds.SB);
                canvas.NB(bounds, this.skin.KB(CH.F));
                canvas.XB(message.C, bounds);
                // A non-zero result tells Windows the background is erased. Returning here skips
                // the base handler, so nothing paints over the fill.
                message.D = new IntPtr(1);
                return;
            }
            base.QJ(ref message);
        }

        public override object GJ
        {
            get => this.skin;
            set
            {
                // The cast throws for a value that is not a D, and then the base setter is never
                // reached.
                this.skin = (D)value;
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
    }
}
