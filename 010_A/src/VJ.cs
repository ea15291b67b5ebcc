/*
 * Fills a native owner-drawn button's background through the skin on WM_ERASEBKGND. Every other
 * message, including an erase that carries no DC, goes to the base handler.
 */
using System;

namespace A
{
    /// <summary>
    /// Skin of a native owner-drawn button: its owner draws the face, so the skin only gives it
    /// the parent's background behind it.
    /// </summary>
    internal sealed class VJ : a
    {
        private const int WM_ERASEBKGND = 0x14;

        private D skin;

        public VJ(IntPtr hWnd) : base(hWnd)
        {
        }

        protected override void QJ(ref a.N message)
        {
            if (message.ac == WM_ERASEBKGND && message.C != IntPtr.Zero)
            {
                // The canvas is filled by ZL over the client bounds and then sent to the erase DC;
                // a result of 1 marks the erase as handled.
                DJ bounds = J.Y(this.OJ);
                QJ canvas = this.skin.IB(bounds.SB);
                this.ZL(canvas, bounds, bounds);
                canvas.XB(message.C, bounds);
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
