/*
 * Skins a grid control through NB. The layout step reads the window's style words to set the
 * scroll bars and the edge, and SK draws the edge before the base drawing. The grid's colours are
 * swapped for the skin's only where the application left system colours. The original colours are
 * captured once, in the constructor. They are applied in UJ, and again in FJ when HJ holds, and
 * put back in VJ, so only colours the skin set are ever undone.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Skin of the third-party grids that ControlFactory recognises by name: an edit-like
    /// border and skinned scroll bars around the grid, and the skin's colours for a grid that
    /// uses system colours.
    /// </summary>
    internal sealed class UI : NB
    {
        private const int GWL_STYLE = -16;
        private const int GWL_EXSTYLE = -20;
        private const int WS_BORDER = 0x00800000;
        private const int WS_HSCROLL = 0x00100000;
        private const int WS_VSCROLL = 0x00200000;
        private const int WS_EX_CLIENTEDGE = 0x200;

        private Control grid;
        private PD skin;
        /// <summary>
        /// Captured at construction, before any skin colour is set; the IsSystemColor test on these
        /// copies, not on the live properties, decides what is swapped and what is restored.
        /// </summary>
        private Color originalBackColor;
        private Color originalForeColor;

        public UI(Control grid) : base(grid, new LH())
        {
            this.grid = grid;
            this.originalBackColor = grid.BackColor;
            this.originalForeColor = grid.ForeColor;
        }

        public override object GJ
        {
            get => this.skin;
            set
            {
                this.skin = (PD)value;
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
            if (this.originalBackColor.IsSystemColor)
            {
                this.grid.BackColor = this.originalBackColor;
            }
            if (this.originalForeColor.IsSystemColor)
            {
                this.grid.ForeColor = this.originalForeColor;
            }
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

        protected override void UK(KH layout)
        {
            base.UK(layout);
            int style = global::A.J.D(this.OJ, GWL_STYLE);
            int exStyle = global::A.J.D(this.OJ, GWL_EXSTYLE);
            layout.JD.HE = (style & WS_VSCROLL) != 0;
            layout.HD.HE = (style & WS_HSCROLL) != 0;
            // A client edge takes the skin's CC, a plain WS_BORDER gives 1, and neither gives 0;
            // with both bits set, CC wins because the client edge is tested first.
            layout.OD = (exStyle & WS_EX_CLIENTEDGE) != 0 ? this.skin.CC : (style & WS_BORDER) != 0 ? 1 : 0;
        }

        protected override void SK(QJ canvas, DJ bounds, IntPtr clip)
        {
            // The edge is drawn only when TO.OD is above zero, with state A for an enabled grid
            // and B for a disabled one.
            if (this.TO.OD > 0)
            {
                this.skin.VB(canvas, bounds, this.grid.Enabled ? global::A.CL.A : global::A.CL.B);
            }
            base.SK(canvas, bounds, clip);
        }

        private void ApplySkinColors()
        {
            if (this.originalBackColor.IsSystemColor)
            {
                // An enabled grid takes YB and a disabled one ZB; the colour set here is fixed at
                // the time of the call, so it follows an enabled change only when ApplySkinColors
                // runs again.
                this.grid.BackColor = (this.grid.Enabled ? this.skin.YB : this.skin.ZB).V();
            }
            if (this.originalForeColor.IsSystemColor)
            {
                this.grid.ForeColor = this.skin.XB.V();
            }
        }
    }
}
