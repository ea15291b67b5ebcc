using System;

namespace A
{
    /// <summary>
    /// Skin of a dialog embedded in another window (a child dialog, such as a page of a property
    /// sheet or a common dialog's extension): its background and the background of its static
    /// and dialog children come from the skin's dialog colour.
    /// </summary>
    internal sealed class UD : a
    {
        private const int WM_ERASEBKGND = 0x14;
        private const int WM_CTLCOLORDLG = 0x136;
        private const int WM_CTLCOLORSTATIC = 0x138;

        private D skin;

        public UD(IntPtr hWnd) : base(hWnd)
        {
        }

        protected override void QJ(ref a.N message)
        {
            switch (message.ac)
            {
            case WM_ERASEBKGND:
                if (message.C == IntPtr.Zero)
                {
                    goto default;
                }
                DJ bounds = J.W(this.OJ);
                QJ canvas = this.skin.IB(bounds.SB);
                canvas.NB(bounds, this.skin.KB(CH.P));
                canvas.XB(message.C, bounds);
                message.D = new IntPtr(1);
                break;
            case WM_CTLCOLORDLG:
            case WM_CTLCOLORSTATIC:
                CD.Q(message.C, this.skin.JB(CH.S).Z);
                CD.R(message.C, 1);
                message.D = this.skin.KB(CH.P).H;
                break;
            default:
                base.QJ(ref message);
                break;
            }
        }

        public override object GJ
        {
            get => this.skin;
            set
            {
                this.skin = (D)value;
                base.GJ = value;
            }
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
            this.RM();
        }

        protected override void VJ(IntPtr handle)
        {
            base.VJ(handle);
            this.RM();
        }

        protected override void RJ(bool disposing)
        {
            if (disposing && !this.KJ)
            {
                this.skin = null;
            }
            base.RJ(disposing);
        }
    }
}
