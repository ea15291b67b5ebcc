/*
 * Skins a native window: it answers one message by setting colors on the device context passed in
 * the message from the skin and returning a skin handle, and passes other messages to the base.
 * Style words cached when a handle is attached decide the reported border width and how the border
 * is painted. Scrollbar visibility is mirrored into the live window style.
 */
namespace A
{
    using System;
    using System.Drawing.Text;
    using System.Windows.Forms;

    internal sealed class RH : DD
    {
        private NE skin;
        private int style;
        private int exStyle;


        public RH(nint handle) : base(handle, new LH())
        {
        }

        protected override void QJ(ref a.N message)
        {
            int msg = message.ac;
            // Message 37172 is handled here rather than in the base, and its result is written by
            // OnControlColor.
            if (msg == 37172)
            {
                this.OnControlColor(ref message);
            }
            else
            {
                base.QJ(ref message);
            }
        }

        public override object GJ
        {
            get
            {
                return this.skin;
            }
            set
            {
                // The cast throws for a non-NE value, before the base is updated.
                this.skin = (NE) value;
                base.GJ = value;
            }
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
            }
            base.RJ(disposing);
        }

        private void OnControlColor(ref a.N message)
        {
            nint hdc = message.C;
            // In both branches the chosen skin handle is returned through message.D.
            if (!CD.yx(this.OJ))
            {
                CD.P(hdc, this.skin.ZB.Z);
                message.D = this.skin.BC.H;
            }
            else
            {
                CD.Q(hdc, this.skin.XB.Z);
                CD.P(hdc, this.skin.YB.Z);
                message.D = this.skin.AC.H;
            }
        }

        protected override void UJ(nint handle)
        {
            base.UJ(handle);
            // These are cached once per handle, so UK and SK ignore later style changes.
            this.style = J.D(handle, -16);
            this.exStyle = J.D(handle, -20);
        }

        protected override void UK(KH metrics)
        {
            base.UK(metrics);
            // Either bit of mask 131584 selects CC over the plain style bit, e.g. exStyle 512
            // gives 512 & 131584 = 512.
            if ((this.exStyle & 131584) != 0)
            {
                metrics.OD = this.skin.CC;
            }
            else if ((this.style & 8388608) != 0)
            {
                metrics.OD = 1;
            }
            else
            {
                metrics.OD = 0;
            }
        }

        protected override void SK(QJ graphics, DJ bounds, nint region)
        {
            if ((this.exStyle & 131584) != 0)
            {
                // This keeps the same precedence as UK, so the painted border matches the reported
                // width.
                this.skin.VB(graphics, bounds, PG.A);
            }
            else if ((this.style & 8388608) != 0)
            {
                graphics.JB(bounds, TI.O);
            }
            base.SK(graphics, bounds, region);
        }

        protected override void EL(MH scrollBar)
        {
            if (!this.XO)
            {
                // The style is read live, so other bits changed elsewhere survive the toggle.
                int windowStyle = J.D(this.OJ, -16);
                // For example, VD 100 and UD 250 gives visible, and equal values hide the bar.
                bool visible = scrollBar.VD < scrollBar.UD;
                // The style is only written and RM called when visibility changes.
                if (visible != scrollBar.HE)
                {
                    scrollBar.HE = visible;
                    int scrollStyle = (scrollBar.SD == SG.B) ? 0x200000 : 0x100000;
                    if (visible)
                    {
                        windowStyle |= scrollStyle;
                    }
                    else
                    {
                        windowStyle &= ~scrollStyle;
                    }
                    J.G(this.OJ, -16, windowStyle);
                    this.RM();
                }
            }
        }
    }
}
