/*
 * Skins a WinForms Panel by taking over its background painting and its border metrics. QJ sends
 * three message values to handlers. While skin.RB and base.DM both hold, those handlers render
 * into an off-screen QJ buffer from skin.IB and copy it to a device context; otherwise they fall
 * back to the base. GN is the painter shared by those handlers and by IP. When skinning is
 * inactive, a system BackColor is swapped for a skin color and later put back from the value
 * captured at construction.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace A {
    internal sealed class AJ : NB, R, S {
        private Panel panel;
        /// <summary>
        /// Set through R.AK. GN paints with this control in place of Parent, but only while its
        /// handle exists and CD.zb accepts it.
        /// </summary>
        private Control backgroundSource;
        private QD skin;
        /// <summary>
        /// Captured once in the constructor. Both color methods test it, and RestoreBackColor
        /// writes it back.
        /// </summary>
        private Color originalBackColor;

        public AJ(Panel target)
            : base(target, new LH()) {
            this.panel = target;
            this.originalBackColor = this.panel.BackColor;
        }

        protected override void QJ(ref Message m) {
            switch (m.Msg) {
                case 0x0014:
                    this.WmEraseBackground(ref m);
                    return;

                case 0x0318:
                    this.WmPrintClient(ref m);
                    return;

                case 0x3900:
                    this.WmPaintBackgroundRequest(ref m);
                    return;
            }
            base.QJ(ref m);
        }

        private void WmPaintBackgroundRequest(ref Message m) {
            // LParam holds a GCHandle. Only a BH target is painted, and the result is 1 either
            // way.
            GCHandle target = (GCHandle)m.LParam;
            BH tag = target.Target as BH;
            if (tag != null) {
                this.IP(tag);
            }
            m.Result = new IntPtr(1);
        }

        private void WmPrintClient(ref Message m) {
            // A zero WParam gives no device context, so that case also goes to the base.
            if (this.skin.RB && base.DM && (m.WParam != IntPtr.Zero)) {
                this.PrintBackground(m.WParam);
                m.Result = IntPtr.Zero;
            } else {
                base.QJ(ref m);
            }
        }

        private void PrintBackground(IntPtr hdc) {
            DJ bounds = J.Y(base.OJ);
            QJ graphics = this.skin.IB(bounds.SB);
            this.GN(graphics, bounds, bounds);
            graphics.XB(hdc, bounds);
        }

        private void WmEraseBackground(ref Message m) {
            if (this.skin.RB && base.DM && (m.WParam != IntPtr.Zero)) {
                IntPtr hdc = m.WParam;
                CD.WB clipRect;
                CD.D(hdc, out clipRect);
                DJ clip = J.M(clipRect);
                // An empty clip box skips drawing, yet the message is still answered with 1 and
                // base.QJ is not called.
                if (clip.J) {
                    DJ bounds = J.Y(m.HWnd);
                    QJ graphics = this.skin.IB(bounds.SB);
                    graphics.BB(clip);
                    this.GN(graphics, bounds, clip);
                    graphics.XB(hdc, clip);
                }
                m.Result = new IntPtr(1);
            } else {
                base.QJ(ref m);
            }
        }

        public override object GJ {
            get {
                return this.skin;
            }
            set {
                this.skin = (QD)value;
                base.GJ = value;
            }
        }

        public override void FJ() {
            base.FJ();
            if (base.HJ) {
                this.ApplySkinBackColor();
            }
        }

        void S.BK() {
            this.ApplySkinBackColor();
        }

        void S.CK() {
            this.RestoreBackColor();
        }

        Control R.AK {
            get {
                return this.backgroundSource;
            }
            set {
                this.backgroundSource = value;
            }
        }

        protected override void RJ(bool disposing) {
            if (disposing && !base.KJ) {
                this.panel = null;
                this.backgroundSource = null;
                this.skin = null;
            }
            base.RJ(disposing);
        }

        /// <summary>
        /// The fill is chosen in this order: TI.Y hands painting to ZL with Parent or
        /// backgroundSource; KnownColor.Control uses skin.AC; other colors where FB holds are
        /// mapped through D.KB; anything else is filled as it is. BackgroundImage is drawn last,
        /// over the fill, at the top-left of DisplayRectangle.
        /// </summary>
        internal void GN(QJ graphics, DJ bounds, DJ clip) {
            TI backColor = new TI(this.panel.BackColor);
            if (backColor.Y) {
                Control parent = this.panel.Parent;
                if ((this.backgroundSource != null) && this.backgroundSource.IsHandleCreated && CD.zb(this.backgroundSource.Handle)) {
                    parent = this.backgroundSource;
                }
                this.ZL(graphics, parent, bounds, clip);
            } else if (backColor.GB == KnownColor.Control) {
                graphics.NB(clip, this.skin.AC);
            } else if (backColor.FB) {
                graphics.NB(clip, ((D)this.skin).KB(backColor.GB));
            } else {
                graphics.NB(clip, backColor);
            }
            if (this.panel.BackgroundImage != null) {
                DJ imageBounds = this.panel.DisplayRectangle;
                this.AM(graphics, imageBounds, clip, imageBounds.OB);
            }
        }

        internal void IP(BH request) {
            if (this.skin.RB && base.DM) {
                DJ bounds = J.Y(base.OJ);
                this.GN(request.G, bounds, request.I);
            } else {
                // Without skinning, the request goes to CD.za as 792 along with the request's JC
                // and 4. 792 equals 0x318, the value QJ routes to WmPrintClient.
                CD.za(base.OJ, 792, request.G.JC, new IntPtr(4));
            }
        }

        private void ApplySkinBackColor() {
            try {
                // Acts only when skin.RB or base.DM is false, skin.TB holds and the captured color
                // is a system color; any exception is swallowed. RestoreBackColor tests the same
                // conditions, so it undoes only what this method could set.
                if (!this.skin.RB || !base.DM) {
                    if (this.skin.TB && this.originalBackColor.IsSystemColor) {
                        this.panel.BackColor = ((D)this.skin).JB(this.originalBackColor.ToKnownColor()).V();
                    }
                }
            } catch { }
        }

        private void RestoreBackColor() {
            try {
                if (!this.skin.RB || !base.DM) {
                    if (this.skin.TB && this.originalBackColor.IsSystemColor) {
                        this.panel.BackColor = this.originalBackColor;
                    }
                }
            } catch { }
        }

        protected override void UJ(IntPtr handle) {
            base.UJ(handle);
            this.ApplySkinBackColor();
            this.UL();
        }

        protected override void VJ(IntPtr handle) {
            base.VJ(handle);
            this.RestoreBackColor();
            this.UL();
        }

        protected override void UK(KH metrics) {
            base.UK(metrics);
            // Bit 0x200000 of the value at index -16 sets JD.HE, and bit 0x100000 sets HD.HE. OD
            // then follows the border style and is 0 for None.
            int style = J.D(base.OJ, -16);
            metrics.JD.HE = (style & 0x200000) != 0;
            metrics.HD.HE = (style & 0x100000) != 0;
            if (this.panel.BorderStyle == BorderStyle.FixedSingle) {
                metrics.OD = SystemInformation.BorderSize.Width;
            } else if (this.panel.BorderStyle == BorderStyle.Fixed3D) {
                metrics.OD = SystemInformation.Border3DSize.Width;
            } else {
                metrics.OD = 0;
            }
        }

        protected override void SK(QJ graphics, DJ bounds, IntPtr hdc) {
            if (this.panel.BorderStyle != BorderStyle.None) {
                this.skin.VB(graphics, bounds, this.panel.BorderStyle, MG.A);
            }
            base.SK(graphics, bounds, hdc);
        }
    }
}
