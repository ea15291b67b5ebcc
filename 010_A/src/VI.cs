/*
 * Skins a WinForms TreeView through NB. The layout step reads the scroll bar bits of the window
 * style and sets the edge from BorderStyle, and SK draws the skin's edge before the base drawing.
 * Tree colours are sent to the native window with tree-view messages. Only colours that were
 * system colours at construction are touched: they are applied in UJ, and in FJ when HJ holds, and
 * reset in VJ.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Skin of a TreeView: its border and scroll bars are drawn by the skin, and a tree that uses
    /// system colours takes the skin's tree colours.
    /// </summary>
    internal sealed class VI : NB
    {
        private const int GWL_STYLE = -16;
        private const int WS_HSCROLL = 0x00100000;
        private const int WS_VSCROLL = 0x00200000;
        private const uint TVM_SETBKCOLOR = 0x111D;
        private const uint TVM_SETTEXTCOLOR = 0x111E;

        private TreeView treeView;
        private PE skin;
        private Color originalBackColor;
        private Color originalForeColor;

        public VI(TreeView treeView) : base(treeView, new LH())
        {
            this.treeView = treeView;
            // Recorded before any skin colour is sent; later tests read these copies, which the
            // skin never changes.
            this.originalBackColor = treeView.BackColor;
            this.originalForeColor = treeView.ForeColor;
        }

        public override object GJ
        {
            get => this.skin;
            set
            {
                this.skin = (PE)value;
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
                // Sending -1 returns the native tree to its default system colour; the TreeView's
                // own colour properties were never changed, so nothing else needs restoring.
                CD.A(handle, TVM_SETBKCOLOR, 0, -1);
            }
            if (this.originalForeColor.IsSystemColor)
            {
                CD.A(handle, TVM_SETTEXTCOLOR, 0, -1);
            }
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
                this.treeView = null;
            }
            base.RJ(disposing);
        }

        protected override void UK(KH layout)
        {
            base.UK(layout);
            int style = global::A.J.D(this.OJ, GWL_STYLE);
            layout.JD.HE = (style & WS_VSCROLL) != 0;
            layout.HD.HE = (style & WS_HSCROLL) != 0;
            // BorderStyle.None gives 0; FixedSingle and Fixed3D both get the same value, the
            // skin's CC.
            layout.OD = this.treeView.BorderStyle == BorderStyle.None ? 0 : this.skin.CC;
        }

        protected override void SK(QJ canvas, DJ bounds, IntPtr clip)
        {
            if (this.treeView.BorderStyle != BorderStyle.None)
            {
                // Drawn under the same BorderStyle test that set OD in UK, with state A when
                // enabled and B when disabled.
                this.skin.VB(canvas, bounds, this.treeView.Enabled ? global::A.SK.A : global::A.SK.B);
            }
            base.SK(canvas, bounds, clip);
        }

        /// <summary>Colours go to the native tree directly, so the control's own colour properties keep the application's values.</summary>
        private void ApplySkinColors()
        {
            if (this.originalBackColor.IsSystemColor)
            {
                // The Z value of each skin colour goes as the message's lParam.
                CD.A(this.OJ, TVM_SETBKCOLOR, 0, this.skin.YB.Z);
            }
            if (this.originalForeColor.IsSystemColor)
            {
                CD.A(this.OJ, TVM_SETTEXTCOLOR, 0, this.skin.XB.Z);
            }
        }
    }
}
