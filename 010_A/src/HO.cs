/*
 * Adjusts the colours of a TextBox. While MJ is false, QJ handles two colour messages itself and
 * passes the others to the base; while MJ is true, every message goes to PL. The handlers pass
 * colours derived from ForeColor to CD.Q and from BackColor to CD.P for the hdc in WParam, and put
 * an H handle in m.Result. The default Window and WindowText colours use pw's own entries, colours
 * whose FB holds use pw's JB/KB lookups, and any other colour is used directly, with DQ caching
 * one GJ for that last case.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TelsaNex.Drawing;

namespace A
{
    /// <summary>
    /// TextBox 自繪類別
    /// </summary>
    internal sealed class HO : L
    {
        private const int MSG_CTLCOLOREDIT = 0x9133;
        private const int MSG_CTLCOLORSTATIC = 0x9138;

        private QE pw;
        private TextBox _control;

        public HO(TextBox c)
            : base(c)
        {
            this._control = c;
        }

        #region 複寫【Overides】
        protected override void QJ(ref System.Windows.Forms.Message m)
        {
            if (!this.MJ)
            {
                switch (m.Msg)
                {
                    case MSG_CTLCOLOREDIT: this.OnCtlColorEdit(ref m); break;
                    case MSG_CTLCOLORSTATIC: this.OnCtlColorStatic(ref m); break;
                    default: base.QJ(ref m); break;
                }
            }
            else
            {
                this.PL(ref m);
            }
        }
        private void OnCtlColorStatic(ref System.Windows.Forms.Message m)
        {
            TI _f = new TI(this._control.ForeColor);
            TI _b = new TI(this._control.BackColor);
            System.IntPtr hdc = m.WParam;
            // A disabled box only gets a background choice: Window maps to pw.ZB with pw.BC, a
            // colour whose FB holds goes through JB and KB, and any other colour goes through DQ.
            // ForeColor is not passed to CD.Q in this branch.
            if (!this._control.Enabled)
            {
                if (_b.GB == System.Drawing.KnownColor.Window)
                {
                    CD.P(hdc, this.pw.ZB.Z);
                    m.Result = this.pw.BC.H;
                }
                else if (_b.FB)
                {
                    CD.P(hdc, ((D)(this.pw)).JB(_b.GB).Z);
                    m.Result = ((D)(this.pw)).KB(_b.GB).H;
                }
                else
                {
                    CD.P(hdc, _b.Z);
                    m.Result = this.DQ(_b).H;
                }
            }
            else if (this._control.ReadOnly)
            {
                // Read-only boxes also set the text colour: WindowText maps to pw.XB, colours
                // whose FB holds to pw's JB entry, and any other colour is passed as it is.
                if (_f.GB == System.Drawing.KnownColor.WindowText)
                    CD.Q(hdc, this.pw.XB.Z);
                else if (_f.FB)
                    CD.Q(hdc, ((D)(this.pw)).JB(_f.GB).Z);
                else
                    CD.Q(hdc, _f.Z);

                // The read-only background uses the same ZB/BC pair as the disabled branch.
                if (_b.GB == System.Drawing.KnownColor.Window)
                {
                    CD.P(hdc, this.pw.ZB.Z);
                    m.Result = this.pw.BC.H;
                }
                else if (_b.FB)
                {
                    CD.P(hdc, ((D)(this.pw)).JB(_b.GB).Z);
                    m.Result = ((D)(this.pw)).KB(_b.GB).H;
                }
                else
                {
                    CD.P(hdc, _b.Z);
                    m.Result = this.DQ(_b).H;
                }
            }
        }
        private void OnCtlColorEdit(ref System.Windows.Forms.Message m)
        {
                System.IntPtr hdc = m.WParam;
                TI _f = new TI(this._control.ForeColor);
                TI _b = new TI(this._control.BackColor);
                if (_f.GB == System.Drawing.KnownColor.WindowText)
                    CD.Q(hdc, this.pw.XB.Z);
                else if (_f.FB)
                    CD.Q(hdc, ((D)(this.pw)).JB(_f.GB).Z);
                else
                    CD.Q(hdc, _f.Z);

                // Editable boxes differ from the read-only case only for a Window background,
                // which uses pw.YB and pw.AC instead of ZB and BC.
                if (_b.GB == System.Drawing.KnownColor.Window)
                {
                    CD.P(hdc, this.pw.YB.Z);
                    m.Result = this.pw.AC.H;
                }
                else if (_b.FB)
                {
                    CD.P(hdc, ((D)(this.pw)).JB(_b.GB).Z);
                    m.Result = ((D)(this.pw)).KB(_b.GB).H;
                }
                else
                {
                    CD.P(hdc, _b.Z);
                    m.Result = this.DQ(_b).H;
                }
        }
        #endregion

        #region 實作【Implements】
        ///<summary>
        /// 屬性：引擎目前使用的相關資訊。
        /// <para>【属性：繪圖引擎已客制化的外觀和风格特徵。】</para>
        ///</summary>
        public override object GJ {
            get { return this.pw; }
            set { this.pw = (QE)value; base.GJ = (object)value; }
        }
        protected override void RJ(bool disposing)
        {
            if (disposing == true && !this.KJ)
            {
                // cw_brush is owned here and is the only object disposed; the other references are
                // just dropped.
                if (this.cw_brush != null) this.cw_brush.Dispose();
                this._control = null;
                this.pw = null;
                this.cw_brush = null;
            }
            base.RJ(disposing);
        }
        #endregion

        #region 內部【Internal Members】
        protected override void UJ(System.IntPtr wParam)
        {
            base.UJ(wParam);
            this.UL();
            this.YJ();
        }
        protected override void VJ(System.IntPtr wParam)
        {
            base.VJ(wParam);
            this.UL();
            this.YJ();
        }
        #endregion

        #region 私有【Privates】
        /// <summary>
        /// 表單工作區背景用畫筆
        /// </summary>
        private GJ cw_brush = null;
        /// <summary>
        /// Returns null when _tpcolor.X holds. Otherwise keeps one cached GJ: it is created on
        /// first use, disposed and rebuilt when TI.U(_tpcolor, cw_brush.G) holds, and reused
        /// otherwise. A GJ returned earlier is therefore disposed once it is replaced.
        /// </summary>
        public GJ DQ(TI _tpcolor )
        {
            if (_tpcolor.X) return null;
            if (this.cw_brush == null)
                this.cw_brush = new GJ(_tpcolor);
            else if (TI.U(_tpcolor, this.cw_brush.G))
            {
                this.cw_brush.Dispose();
                this.cw_brush = new GJ(_tpcolor);
            }
            return this.cw_brush;
        }
        #endregion
    }
}
