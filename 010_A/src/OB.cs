/*
 * Adds skin colours and a skinned border to NB for a control laid out with LH. UJ records the
 * control's original system back and fore colours when those properties are editable, picks a
 * border style from the window and extended styles, and applies skin colours. VJ and S.CK put the
 * recorded colours back. UK sizes the border and SK draws it, and EL shows or hides a bar by
 * flipping its window style bit.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;

using TelsaNex.Drawing;

namespace A {
    sealed class OB:NB, S {
        Control control;
        F skin;
        GH borderStyle;
        System.Drawing.Color backColor, foreColor;
        const int
        WS_BORDER        = 0x00800000,
        WS_EX_CLIENTEDGE = 0x00000200,
        WS_EX_STATICEDGE = 0x00020000;
        public OB(Control target):base(target, new LH()) {
            this.control=target;
            backColor = System.Drawing.Color.Empty;
            foreColor = System.Drawing.Color.Empty;
        }
        protected override void QJ(ref Message m) {
            base.QJ(ref m);
        }
        public override void FJ() {
            base.FJ();
            if(HJ) ApplySkinColors();
        }
        public override bool LJ {
            get {
                return true;
            }
        }
        public override object GJ {
            get {return skin;}
            set {
                skin=(F)value;
                base.GJ = value;
            }
        }
        void S.BK() {
            ApplySkinColors();
        }
        void S.CK() {
            RestoreColors();
        }
        protected override void RJ(bool disposing) {
            if(disposing&&!KJ) {
                control = null;
                skin = null;
            }
            base.RJ(disposing);
        }
        /// <summary>
        /// Border precedence is client edge, then static edge, then plain border, else GH.A.
        /// </summary>
        protected override void UJ(IntPtr handle) {
            base.UJ(handle);
            if(IsEditableColor("BackColor", typeof(System.Drawing.Color)))
            backColor = control.BackColor;
            if(IsEditableColor("ForeColor", typeof(System.Drawing.Color)))
            foreColor = control.ForeColor;
            int style = global::A.J.D(OJ, -16), exStyle=global::A.J.D(OJ, -20);
            if((exStyle & WS_EX_CLIENTEDGE) != 0)
            borderStyle = GH.C;
            else if((exStyle&WS_EX_STATICEDGE) != 0)
            borderStyle = GH.D;
            else if((style&WS_BORDER) != 0)
            borderStyle = GH.B;
            else
            borderStyle = GH.A;
            ApplySkinColors();
            UL();
        }
        protected override void VJ(IntPtr handle) {
            base.VJ(handle);
            RestoreColors();
            UL();
        }
        /// <summary>
        /// Only recorded system colours are replaced, using the skin's colour for the same known
        /// colour, and only when skin.TB holds; exceptions are swallowed and do not propagate.
        /// </summary>
        void ApplySkinColors() {
            try {
                if(skin.TB&&backColor.IsSystemColor)
                control.BackColor = ((D)skin).JB(backColor.ToKnownColor()).V();
                if(skin.TB&&foreColor.IsSystemColor)
                control.ForeColor = ((D)skin).JB(foreColor.ToKnownColor()).V();
            } catch {
            }
        }
        void RestoreColors() {
            try {
                if(skin.TB&&backColor.IsSystemColor)
                control.BackColor = backColor;
                if(skin.TB&&foreColor.IsSystemColor)
                control.ForeColor = foreColor;
            } catch {
            }
        }
        /// <summary>
        /// The border width OD is 2 for GH.C, 1 for GH.D and GH.B, and 0 otherwise; bar visibility
        /// comes from the same style bits that NB.QO reads.
        /// </summary>
        protected override void UK(KH layout) {
            base.UK(layout);
            int style = global::A.J.D(OJ, -16);
            layout.JD.HE = !((style&(0x00200000))==0);
            layout.HD.HE = !((style&(0x00100000))==0);
            if(borderStyle == GH.C)
            layout.OD = 2;
            else if(borderStyle == GH.D)
            layout.OD = 1;
            else if(borderStyle == GH.B)
            layout.OD = 1;
            else
            layout.OD = 0;
        }
        protected override void SK(QJ canvas, DJ bounds, IntPtr clip) {
            if(borderStyle != GH.A)
            skin.VB(canvas, bounds, borderStyle);
            base.SK(canvas, bounds, clip);
        }
        /// <summary>
        /// Skipped during PO. A bar is visible when VD is above 0 and at most UD, so VD 0 hides it;
        /// a change flips the matching style bit and calls UL.
        /// </summary>
        protected override void EL(MH bar) {
            if(!XO) {
                bool visible = bar.VD > 0&&!(bar.VD>bar.UD);
                if(visible != bar.HE) {
                    bar.HE = visible;
                    int flag = bar.SD == SG.B ? 0x00200000 : 0x00100000, style=global::A.J.D(OJ, -16);
                    if(visible)
                    style|=flag;
                    else
                    style&=~flag;
                    global::A.J.G(OJ, -16, style);
                    UL();
                }
            }
        }
        /// <summary>
        /// Requires a browsable, writable, non-design-time property of exactly the given type.
        /// </summary>
        bool IsEditableColor(string name, Type type) {
            PropertyDescriptor property = TypeDescriptor.GetProperties(control)[name];
            return property != null&&property.PropertyType == type&&property.IsBrowsable&&!property.IsReadOnly&&!property.DesignTimeOnly;
        }
    }
}
