/*
 * Applies skin colors and frame drawing to a RichTextBox through the NB base, which receives the
 * box and a new LH. The box's own back and fore colors are captured once at construction.
 * ApplyColors maps those captured values to style colors each time, and RestoreColors writes them
 * back, so applying colors repeatedly does not build on earlier results. QJ filters window
 * messages, and the scroll and frame overrides keep the window-style bits and the frame width in
 * step with the box's state. style must be set through GJ before any color or frame code runs.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    internal sealed class GG : NB, S
    {
        private PD style;
        private RichTextBox richTextBox;
        /// <summary>
        /// Captured once in the constructor and never updated, so color changes made to the box
        /// later from outside this class are not picked up.
        /// </summary>
        private Color originalBackColor;
        private Color originalForeColor;

        public GG(RichTextBox richTextBox)
            : base(richTextBox, new LH())
        {
            this.richTextBox = richTextBox;
            originalBackColor = this.richTextBox.BackColor;
            originalForeColor = this.richTextBox.ForeColor;
        }

        protected override void QJ(ref Message message)
        {
            // While MJ is set, messages 160 to 165, 512 and 514 go only to PL and skip base
            // handling.
            if (MJ)
            {
                switch (message.Msg)
                {
                    case 160:
                    case 161:
                    case 162:
                    case 163:
                    case 164:
                    case 165:
                    case 512:
                    case 514:
                        PL(ref message);
                        return;
                }
            }
            // Message 10 is handled whatever MJ is: base processing runs first, then colors are
            // reapplied for the box's current Enabled value.
            if (message.Msg == 10)
            {
                OnEnableChanged(ref message);
                return;
            }
            base.QJ(ref message);
        }

        private void OnEnableChanged(ref Message message)
        {
            base.QJ(ref message);
            ApplyColors();
            YJ();
        }

        public override object GJ
        {
            get => style;
            set
            {
                // The cast throws InvalidCastException for a non-null value that is not a PD.
                // style is stored before the base sees the value.
                style = (PD)value;
                base.GJ = value;
            }
        }

        public override void FJ()
        {
            base.FJ();
            // Colors are reapplied only when HJ is set.
            if (HJ) ApplyColors();
        }

        void S.BK()
        {
            ApplyColors();
        }

        void S.CK()
        {
            RestoreColors();
        }

        protected override void RJ(bool disposing)
        {
            // References are dropped once, on the disposing path while KJ is still false.
            if (disposing && !KJ)
            {
                richTextBox = null;
                style = null;
            }
            base.RJ(disposing);
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
            // Colors are pushed only after the base has handled the new handle, since the
            // background color is sent through OJ.
            UL();
            ApplyColors();
        }

        protected override void VJ(IntPtr handle)
        {
            base.VJ(handle);
            UL();
            RestoreColors();
            YJ();
        }

        private void ApplyColors()
        {
            // Both wrappers are built from the captured colors rather than the current ones, so a
            // color already replaced by a style color is not mapped a second time.
            TI foreColor = new TI(originalForeColor);
            TI backColor = new TI(originalBackColor);
            if (richTextBox.Enabled)
            {
                // When the box is enabled, a WindowText fore color takes style.XB, any other color
                // whose FB is set takes the matching style entry through JB, and all remaining
                // colors are left as they are.
                if (foreColor.GB == KnownColor.WindowText)
                {
                    richTextBox.ForeColor = style.XB.V();
                }
                else if (foreColor.FB)
                {
                    richTextBox.ForeColor = ((D)style).JB(foreColor.GB).V();
                }
                // The background is not set through BackColor; instead it is sent to OJ with
                // message 1091 and the color's Z value. An original back color that is neither
                // Window nor FB leaves the background unchanged.
                if (backColor.GB == KnownColor.Window)
                {
                    CD.A(OJ, 1091u, 0, style.YB.Z);
                    return;
                }
                if (backColor.FB)
                {
                    CD.A(OJ, 1091u, 0, ((D)style).JB(backColor.GB).Z);
                    return;
                }
            }
            else
            {
                // When the box is disabled, the fore color always comes from JB(CH.R), and a
                // Window background takes style.ZB instead of style.YB.
                richTextBox.ForeColor = ((D)style).JB(CH.R).V();
                if (backColor.GB == KnownColor.Window)
                {
                    CD.A(OJ, 1091u, 0, style.ZB.Z);
                    return;
                }
                if (backColor.FB)
                {
                    CD.A(OJ, 1091u, 0, ((D)style).JB(backColor.GB).Z);
                }
            }
        }

        private void RestoreColors()
        {
            // The captured colors are written back only when NJ is set.
            if (NJ)
            {
                richTextBox.BackColor = originalBackColor;
                richTextBox.ForeColor = originalForeColor;
            }
        }

        protected override void EL(MH scrollInfo)
        {
            // Visibility requires VD above zero and at most UD, and TD different from UD. For
            // example, VD 10, UD 50 and TD 40 is visible, while TD 50 or VD 0 is not.
            bool visible = scrollInfo.VD > 0 && scrollInfo.VD <= scrollInfo.UD && scrollInfo.TD != scrollInfo.UD;
            // The window style changes only when visibility has changed and XO is clear. The
            // 2097152 bit is used for SG.B and the 1048576 bit otherwise.
            if (!XO && visible != scrollInfo.HE)
            {
                scrollInfo.HE = visible;
                int styleBit = (scrollInfo.SD == SG.B) ? 2097152 : 1048576;
                int windowStyle = global::A.J.D(OJ, -16);
                if (visible)
                {
                    windowStyle |= styleBit;
                }
                else
                {
                    windowStyle &= ~styleBit;
                }
                global::A.J.G(OJ, -16, windowStyle);
                UL();
            }
            // IE is set on every call, so a disabled box never marks the bar active, even when the
            // bar is visible.
            scrollInfo.IE = richTextBox.Enabled && visible;
        }

        protected override void UK(KH frameInfo)
        {
            base.UK(frameInfo);
            uint windowStyle = global::A.J.E(OJ, -16);
            // Reads back the same two bits that EL writes: 2097152 sets JD and 1048576 sets HD.
            frameInfo.JD.HE = ((windowStyle & 2097152u) != 0u);
            frameInfo.HD.HE = ((windowStyle & 1048576u) != 0u);
            // OD is style.CC for Fixed3D, 1 for FixedSingle and 0 for any other border style.
            if (richTextBox.BorderStyle == BorderStyle.Fixed3D)
            {
                frameInfo.OD = style.CC;
                return;
            }
            if (richTextBox.BorderStyle == BorderStyle.FixedSingle)
            {
                frameInfo.OD = 1;
                return;
            }
            frameInfo.OD = 0;
        }

        protected override void SK(QJ graphics, DJ bounds, IntPtr handle)
        {
            // The border is drawn before base.SK runs, and a box with no border draws nothing
            // here.
            if (richTextBox.BorderStyle == BorderStyle.Fixed3D)
            {
                style.VB(graphics, bounds, global::A.CL.A);
            }
            else if (richTextBox.BorderStyle == BorderStyle.FixedSingle)
            {
                graphics.JB(bounds, TI.O);
            }
            base.SK(graphics, bounds, handle);
        }
    }
}
