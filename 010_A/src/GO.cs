/*
 * Adjusts an MdiClient on top of the NB base. QJ intercepts WM_NCACTIVATE, WM_MDITILE and
 * WM_MDICASCADE, passes each to PL first, and then refreshes: through FL after activation, or by
 * redrawing every child after tiling or cascading. UK and EL keep the HE flags on the KH and MH
 * objects in step with the WS_HSCROLL and WS_VSCROLL bits of the window style. SK draws through
 * pw.VB before the base drawing runs.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    internal sealed class GO : NB
    {
        private const int WM_NCACTIVATE = 0x0086;
        private const int WM_MDITILE = 0x0226;
        private const int WM_MDICASCADE = 0x0227;
        private const int GWL_STYLE = -16;
        private const int WS_HSCROLL = 0x00100000;
        private const int WS_VSCROLL = 0x00200000;
        private const uint RDW_INVALIDATE = 0x0001;
        private const uint RDW_UPDATENOW = 0x0100;
        private const uint RDW_FRAME = 0x0400;

        private MdiClient _control;
        private GF pw;
        private System.Drawing.Color appearance;

        public GO(MdiClient c) : base(c, new LH())
        {
            _control = c;
            appearance = this._control.BackColor;
        }

        #region implemens
        #region 複寫【Overides】
        protected override void QJ(ref System.Windows.Forms.Message m)
        {
            switch (m.Msg)
            {
                case WM_NCACTIVATE: this.OnNcActivate(ref m); break;
                case WM_MDITILE: this.OnMdiTile(ref m); break;
                case WM_MDICASCADE: this.OnMdiCascade(ref m); break;
                default: base.QJ(ref m); break;
            }
        }
        private void OnNcActivate(ref System.Windows.Forms.Message m)
        {
            this.PL(ref m); this.FL();
        }

        private void OnMdiTile(ref System.Windows.Forms.Message m)
        {
            // Children are redrawn only after PL has handled the arrangement message, for both
            // tile and cascade.
            this.PL(ref m); this.RedrawChildren();
        }

        private void OnMdiCascade(ref System.Windows.Forms.Message m)
        {
            this.PL(ref m); this.RedrawChildren();
        }
        #endregion

        #region 實作【Implements】
        ///<summary>
        /// 屬性：引擎目前使用的相關資訊。
        /// <para>【属性：繪圖引擎已客制化的外觀和风格特徵】</para>
        ///</summary>
        public override object GJ {
            get { return this.pw; }
            set { this.pw = (GF)value; base.GJ = (object)value; }
        }
        /// <summary>
        /// 釋放資源
        /// </summary>
        protected override void RJ(bool disposing)
        {
            if (disposing == true && !this.KJ)
            {
                this._control = null;
                this.pw = null;
            }
            base.RJ(disposing);
        }
        #endregion
        #endregion

        #region 內部【Internal Subs...】
        protected override void UJ(IntPtr wParam)
        {
            base.UJ(wParam); this.UL();
        }
        protected override void VJ(IntPtr wParam)
        {
            base.VJ(wParam); this.UL();
        }
        /// <summary>
        /// 重繪所有子視窗
        /// </summary>
        private void RedrawChildren()
        {
            // Each child gets RDW_INVALIDATE, RDW_UPDATENOW and RDW_FRAME through CD.D, asking for
            // client area and frame to be invalidated and repainted at once rather than on a later
            // paint.
            for (int i = 0; i < this._control.Controls.Count; ++i)
                CD.D(this._control.Controls[i].Handle, IntPtr.Zero, IntPtr.Zero, RDW_INVALIDATE | RDW_UPDATENOW | RDW_FRAME);
        }
        protected override void UK(KH poston)
        {
            base.UK(poston);
            // Copies the style's scroll bits into poston: JD.HE from WS_VSCROLL and HD.HE from
            // WS_HSCROLL. Example: a style with 0x00200000 set and 0x00100000 clear gives JD.HE
            // true and HD.HE false.
            int z = global::A.J.D(this.OJ, GWL_STYLE);
            poston.JD.HE = (z & WS_VSCROLL) != 0;
            poston.HD.HE = (z & WS_HSCROLL) != 0;
            poston.OD = 2;
        }
        protected override void SK(QJ canvas, DJ ext, IntPtr hdc)
        {
            // pw.VB draws first with GH.C, and then the base SK runs on the same canvas.
            this.pw.VB(canvas, ext, GH.C);
            base.SK(canvas, ext, hdc);
        }
        private void UpdateLayout()
        {
            DJ r = global::A.DJ.K;
            this.TK(this.TO.GD, ref r);
            this.FL();
        }
        protected override void EL(MH capval)
        {
            // Does nothing while XO holds.
            if (!this.XO)
            {
                // A bar is wanted when VD + 2 is less than UD - TD. Example: VD 100, TD 20 and UD
                // 150 give 102 < 130, so true; with UD 120 the test is 102 < 100, so false. The
                // style is touched only when this differs from the current HE.
                bool hss = capval.VD + 2 < capval.UD - capval.TD;
                if (hss != capval.HE)
                {
                    capval.HE = hss;
                    // An SD of SG.B selects WS_VSCROLL and anything else selects WS_HSCROLL. The
                    // bit is set or cleared, written back to the style, and UpdateLayout then
                    // reruns TK and FL.
                    int wsf = capval.SD == SG.B ? WS_VSCROLL : WS_HSCROLL;
                    int z = global::A.J.D(this.OJ, GWL_STYLE);
                    if (hss) z |= wsf;
                    else z &= ~wsf;
                    CD.D(this.OJ, GWL_STYLE, z);
                    this.UpdateLayout();
                }
            }
        }
        #endregion

        #region 色彩【Colors】
        /// <summary>
        /// 套用皮膚的背景顏色。
        /// </summary>
        private void ApplySkinColor()
        {
            try 
            {
                if ((!this.pw.RB || !this.DM) && this.pw.TB&& this.appearance.IsSystemColor)
                    this._control.BackColor = ((D)(this.pw)).JB(this.appearance.ToKnownColor()).V();
            }
            catch { }
        }

        /// <summary>
        /// 還原原本的背景顏色。
        /// </summary>
        private void RestoreColor()
        {
            try 
            {
                if (!this.pw.RB || !this.DM)
                    if (this.pw.TB&& this.appearance.IsSystemColor)
                        this._control.BackColor = this.appearance;
            }
            catch { }
        }
        #endregion
    }
}
