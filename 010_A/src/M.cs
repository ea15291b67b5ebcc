/*
 * Paints a tool bar's background with the current skin. When DM is set, an erase-background
 * message that carries a device context is drawn off-screen by the skin and copied to that
 * context; every other message goes to the base handler. UJ and VJ both call UL after the base
 * call.
 */
using System;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Skin of a ToolBar: the bar's background is the skin's tool bar background; the buttons
    /// are drawn by the tool bar itself.
    /// </summary>
    internal sealed class M : L
    {
        private const int WM_ERASEBKGND = 0x14;

        private ToolBar toolBar;
        private OD skin;

        public M(ToolBar toolBar) : base(toolBar)
        {
            this.toolBar = toolBar;
        }

        protected override void QJ(ref Message m)
        {
            // A zero WParam has no device context to copy into, so it falls through to the base
            // handler.
            if (m.Msg == WM_ERASEBKGND && m.WParam != IntPtr.Zero && this.DM)
            {
                DJ bounds = global::A.J.W(m.HWnd);
                QJ canvas = this.skin.IB(bounds.SB);
                this.skin.KC(canvas, bounds, ML.A);
                canvas.XB(m.WParam, bounds);
                // A nonzero result tells Windows the background is already erased, so default
                // erasing is skipped.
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
                // A value that is not an OD throws InvalidCastException before the base setter
                // runs.
                this.skin = (OD)value;
                base.GJ = value;
            }
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
            this.UL();
        }

        protected override void VJ(IntPtr handle)
        {
            base.VJ(handle);
            this.UL();
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
                this.toolBar = null;
            }
            base.RJ(disposing);
        }
    }
}
