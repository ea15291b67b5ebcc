/*
 * Skins a WinForms PropertyGrid without painting its parts. It swaps the grid's background and
 * line colours for the skin's, and paints only the erased background of the grid window. Colours
 * are checked against copies taken in the constructor. They are applied in UJ, and in FJ when HJ
 * holds, and restored in VJ.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Skin of a PropertyGrid: the grid's own surfaces take the skin's colours, and the area
    /// between its parts is filled with the skin's container background.
    /// </summary>
    internal sealed class XD : L
    {
        private const int WM_ERASEBKGND = 0x14;

        private PropertyGrid grid;
        private BB skin;
        private Color originalBackColor;
        private Color originalLineColor;

        public XD(PropertyGrid grid) : base(grid)
        {
            this.grid = grid;
            this.originalBackColor = grid.BackColor;
            this.originalLineColor = grid.LineColor;
        }

        protected override void QJ(ref Message m)
        {
            // Only an erase that carries a DC while DM is set is handled here; any other case goes
            // to base.QJ.
            if (m.Msg == WM_ERASEBKGND && m.WParam != IntPtr.Zero && this.DM)
            {
                DJ bounds = global::A.J.W(m.HWnd);
                QJ canvas = this.skin.IB(bounds.SB);
                this.skin.SC(canvas, bounds, bounds);
                canvas.XB(m.WParam, bounds);
                // Returning here skips base.QJ, so the skin's fill is the only erase for this
                // message.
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
                this.skin = (BB)value;
                base.GJ = value;
            }
        }

        public override void FJ()
        {
            base.FJ();
            if (this.HJ)
            {
                this.ApplySkinColors();
            }
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
            this.ApplySkinColors();
        }

        protected override void VJ(IntPtr handle)
        {
            base.VJ(handle);
            this.RestoreColors();
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
                this.grid = null;
            }
            base.RJ(disposing);
        }

        /// <summary>System colours of the grid are replaced by the skin's; colours the application chose are kept.</summary>
        private void ApplySkinColors()
        {
            if (this.originalBackColor.IsSystemColor)
            {
                this.grid.BackColor = this.skin.YB.V();
            }
            if (this.originalLineColor.IsSystemColor)
            {
                // The lines also get YB, the same colour as the background, rather than keeping
                // the system line colour.
                this.grid.LineColor = this.skin.YB.V();
            }
        }

        private void RestoreColors()
        {
            // Only colours that were system colours are put back; a colour the application chose
            // was never replaced, so it is left as it is.
            if (this.originalBackColor.IsSystemColor)
            {
                this.grid.BackColor = this.originalBackColor;
            }
            if (this.originalLineColor.IsSystemColor)
            {
                this.grid.LineColor = this.originalLineColor;
            }
        }
    }
}
