/*
 * Takes over the drawing of a Splitter. QJ sends four window messages to handlers and passes the
 * rest to the base. WM_PAINT and WM_PRINTCLIENT fill through QN when pw.RB and DM hold, WM_NCPAINT
 * draws the border through pw.VB unless BorderStyle is None, and WM_NCCALCSIZE sizes that border.
 * appearance keeps the BackColor seen at construction, and ApplySkinColor and RestoreColor switch
 * BackColor between a colour from pw and that original.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using TelsaNex.Drawing;

namespace A
{
    /// <summary>
    /// Splitter 自繪類別
    /// </summary>
    internal sealed class FO : L, S
    {
        private const int WM_PAINT = 0x000F;
        private const int WM_NCCALCSIZE = 0x0083;
        private const int WM_NCPAINT = 0x0085;
        private const int WM_PRINTCLIENT = 0x0318;

        private Splitter _control;
        private FB pw;
        private System.Drawing.Color appearance;

        public FO(Splitter c) : base(c)
        {
            _control = c;
            appearance = this._control.BackColor;
        }

        #region 複寫【Overides】
        protected override void QJ(ref System.Windows.Forms.Message m)
        {
            switch (m.Msg)
            {
                case WM_PAINT: OnPaint(ref m); break;
                case WM_NCPAINT: this.OnNcPaint(ref m); break;
                case WM_PRINTCLIENT: this.OnPrintClient(ref m); break;
                case WM_NCCALCSIZE: this.OnNcCalcSize(ref m); break;
                default: base.QJ(ref m); break;
            }
        }
        private void OnPaint(ref System.Windows.Forms.Message m)
        {
            // A non-zero WParam supplies the hdc to draw into, so the whole extent is painted
            // straight to it without the CD.A/CD.yq pair.
            if (m.WParam != IntPtr.Zero) PaintTo(m.WParam);
            else if (this.pw.RB && this.DM)
            {
                CD.KC param;
                // CD.A and CD.yq are paired: yq runs whether or not r.J holds. The canvas is sized
                // from the full extent, but only r is filled and passed with hdc to XB.
                IntPtr hdc = CD.A(m.HWnd, out param);
                DJ r = global::A.J.M(param.fr);
                if (r.J)
                {
                    DJ ext = global::A.J.Y(m.HWnd);
                    QJ canvas = this.pw.IB(ext.SB);
                    canvas.BB(r);
                    this.QN(canvas, ext, r);
                    canvas.XB(hdc, r);
                }
                CD.yq(m.HWnd, ref param);
                m.Result = IntPtr.Zero;
            } 
            else base.QJ(ref m);
        }

        private void OnNcPaint(ref System.Windows.Forms.Message m)
        {
            switch (this._control.BorderStyle)
            {
                case BorderStyle.None:
                    this.PL(ref m);
                    break;
                default:
                    // The width passed to XB follows the style: 1 for FixedSingle and 2 for any
                    // other non-None style. The hdc from CD.A is handed to CD.F before returning.
                    System.IntPtr hdc = CD.A(m.HWnd, IntPtr.Zero, 3u);
                    DJ r = global::A.J.W(m.HWnd);
                    QJ canvas = this.pw.IB(r.SB);
                    this.pw.VB(canvas, r, this._control.BorderStyle);
                    switch (this._control.BorderStyle)
                    {
                        case BorderStyle.FixedSingle: canvas.XB(hdc, new Margins(1)); break;
                        default: canvas.XB(hdc, new Margins(2)); break;
                    }
                    CD.F(m.HWnd, hdc);
                    m.Result = IntPtr.Zero;
                    break;
            }
        }
        private void OnNcCalcSize(ref System.Windows.Forms.Message m)
        {
            switch (this._control.BorderStyle)
            {
                case BorderStyle.None:
                    this.PL(ref m);
                    break;
                default:
                    // Reads the structure at LParam and adjusts it by the border width for the
                    // style: SystemInformation.BorderSize for FixedSingle, Border3DSize otherwise.
                    // It then writes the structure back into the same buffer, so the change
                    // reaches Windows.
                    CD.EC p = new CD.EC();
                    p.A = (CD.WB)Marshal.PtrToStructure(m.LParam, typeof(CD.WB));
                    DJ r = global::A.J.M(p.A);
                    if (this._control.BorderStyle == BorderStyle.FixedSingle)
                    {
                        Size borderSize = SystemInformation.BorderSize;
                        r.Q(borderSize.Width);
                    }
                    else r.Q(SystemInformation.Border3DSize.Width);
                    p.A = global::A.J.N(r);
                    Marshal.StructureToPtr(p.A, m.LParam, false);
                    m.Result = new IntPtr(0x0600);
                    break;
            }
        }
        private void OnPrintClient(ref System.Windows.Forms.Message m)
        {
            // Takes over only when an hdc is supplied and pw.RB and DM hold; otherwise the base
            // handler runs.
            if (this.pw.RB && this.DM && m.WParam != IntPtr.Zero)
            {
                PaintTo(m.WParam);
                m.Result = IntPtr.Zero;
            }
            else base.QJ(ref m);
        }
        private void PaintTo(IntPtr hdc)
        {
            DJ ext = global::A.J.Y(this.OJ);
            QJ canvas = this.pw.IB(ext.SB);
            this.QN(canvas, ext, ext);
            canvas.XB(hdc, ext);
        }
        #endregion

        #region 實作【Implements】
        ///<summary>
        /// 屬性：引擎目前使用的相關資訊。
        /// <para>【属性：繪圖引擎已客制化的外觀和风格特徵】</para>
        ///</summary>
        public override object GJ {
            get { return this.pw; } 
            set { this.pw = (FB)value; base.GJ = (object)value; }
        }

        public override void FJ()
        {
            base.FJ();
            // The skin colour is reapplied after the base FJ work only while HJ holds.
            if (this.HJ) this.ApplySkinColor();
        }

        void S.BK()
        {
            this.ApplySkinColor();
        }
        void S.CK()
        {
            this.RestoreColor();
        }
        /// <summary>
        /// 釋放資源
        /// </summary>
        protected override void RJ(bool disposing)
        {
            // References are dropped only on a disposing call while KJ is false; base.RJ always
            // runs.
            if (disposing == true && !this.KJ)
            {
                this._control = null;
                this.pw = null;
            }
            base.RJ(disposing);
        }
        #endregion

        #region 內部【Internal Members】
        /// <summary>
        /// 以背景顏色填滿指定區域
        /// </summary>
        internal void QN(QJ canvas, DJ ext, DJ draw)
        {
            // The fill is chosen in order: a BackColor of KnownColor.Control uses pw.LB;
            // otherwise, if tgt.FB holds, pw's KB entry for tgt.GB; any other colour is used as it
            // is.
            TI tgt = new TI(this._control.BackColor);
            if (tgt.GB == System.Drawing.KnownColor.Control)
            {
                canvas.NB(draw, this.pw.LB);
                return;
            }

            if (tgt.FB)
            {
                canvas.NB(draw, ((D)(this.pw)).KB(tgt.GB));
                return;
            }

            canvas.NB(draw, tgt);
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
                // Recolours only when appearance was a system colour and pw.TB holds, and not
                // while both pw.RB and DM hold; the new colour is pw's JB entry for that known
                // colour. Any exception is swallowed, so BackColor keeps its previous value.
                if ((!this.pw.RB || !this.DM) && this.pw.TB && this.appearance.IsSystemColor)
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
                // Uses the same conditions as ApplySkinColor but puts back the BackColor captured
                // at construction.
                if (!this.pw.RB || !this.DM)
                    if (this.pw.TB && this.appearance.IsSystemColor)
                        this._control.BackColor = this.appearance;
            }
            catch { }
        }

        protected override void UJ(IntPtr wParam)
        {
            // UJ applies the skin colour and VJ restores the original, each after the base call
            // and UL.
            base.UJ(wParam); this.UL(); this.ApplySkinColor();
        }

        protected override void VJ(IntPtr wParam)
        {
            base.VJ(wParam); this.UL(); this.RestoreColor();
        }
        #endregion
    }
}
