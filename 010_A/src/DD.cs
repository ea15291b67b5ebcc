using System;
using System.Runtime.InteropServices;

namespace A
{
    /// <summary>
    /// Base of the native skins that draw their window's frame and scroll bars themselves. The
    /// frame layout (TO) places the border, the client area and the bars in window
    /// coordinates; the window's client area is fitted to it (WM_NCCALCSIZE), hit tests come
    /// from it (WM_NCHITTEST) and the frame is painted from it (WM_NCPAINT and WM_PRINT). The
    /// bars keep working through the window's own procedure; the skin follows their state.
    /// The readable name (ScrollBarControl) is the same base: OnCalcs follows UK, OnPaint SK and
    /// OnScrollBarChanged EL.
    /// </summary>
    internal abstract class DD : a
    {
        private const int WM_SIZE = 0x05;
        private const int WM_NCCALCSIZE = 0x83;
        private const int WM_NCHITTEST = 0x84;
        private const int WM_NCPAINT = 0x85;
        private const int WM_HSCROLL = 0x114;
        private const int WM_VSCROLL = 0x115;
        private const int WM_MOUSEWHEEL = 0x20A;
        private const int HTCLIENT = 1;
        private const int WVR_REDRAW = 0x300;

        private readonly KH layout;
        private bool updating;

        protected DD(IntPtr window, LH layout) : base(window)
        {
            this.layout = layout;
        }

        /// <summary>The frame layout.</summary>
        protected KH TO => this.layout;

        /// <summary>True while the skin itself brings the bars up to date.</summary>
        protected bool XO => this.updating;

        /// <summary>Readable name of XO.</summary>
        protected bool SuppressScrollStyle => this.XO;

        /// <summary>The frame is painted again whenever a bar changes.</summary>
        protected virtual bool GL => true;

        protected override void QJ(ref N message)
        {
            switch (message.ac)
            {
            case WM_NCCALCSIZE:
                this.OnNcCalcSize(ref message);
                break;
            case WM_NCHITTEST:
                this.OnNcHitTest(ref message);
                break;
            case WM_NCPAINT:
                this.PaintFrame(message.C);
                message.D = IntPtr.Zero;
                break;
            case WM_SIZE:
            case WM_HSCROLL:
            case WM_VSCROLL:
            case WM_MOUSEWHEEL:
                base.QJ(ref message);
                if (this.UpdateBars() && this.GL)
                {
                    this.RM();
                }
                break;
            default:
                base.QJ(ref message);
                break;
            }
        }

        /// <summary>A bar's state changed.</summary>
        protected virtual void EL(MH scrollBar)
        {
            this.OnScrollBarChanged(scrollBar);
        }

        /// <summary>A bar's state changed: the default shows it as the window style says.</summary>
        protected virtual void OnScrollBarChanged(MH scrollBar)
        {
            int style = global::A.J.D(this.OJ, -16);
            scrollBar.HE = (style & (scrollBar.SD == SG.B ? 0x00200000 : 0x00100000)) != 0;
        }

        /// <summary>Passes the skin's bar sizes to the layout before it measures.</summary>
        protected virtual void UK(KH metrics)
        {
            F skin = this.GJ as F;
            if (skin != null)
            {
                metrics.MD = skin.GC;
                metrics.ND = skin.HC;
            }
            this.OnCalcs(new CalcsState(metrics));
        }

        /// <summary>The frame is being measured: a skin may choose its border.</summary>
        protected virtual void OnCalcs(CalcsState state)
        {
        }

        /// <summary>Draws the bars and the corner between them into a canvas the size of the window.</summary>
        protected virtual void SK(QJ canvas, DJ bounds, IntPtr region)
        {
            this.OnPaint(canvas, bounds, region);
        }

        /// <summary>Draws the bars and the corner between them.</summary>
        protected virtual void OnPaint(QJ canvas, DJ bounds, IntPtr region)
        {
            F skin = this.GJ as F;
            if (skin == null)
            {
                return;
            }
            MH vertical = this.layout.JD;
            MH horizontal = this.layout.HD;
            if (vertical.HE)
            {
                DL state = vertical.IE ? DL.A : DL.D;
                skin.DC(canvas, vertical.ZD, global::A.ZJ.A, state);
                skin.DC(canvas, vertical.AE, global::A.ZJ.B, state);
                skin.DC(canvas, vertical.DE, global::A.ZJ.E, state);
                skin.DC(canvas, vertical.EE, global::A.ZJ.F, state);
                skin.DC(canvas, vertical.BE, global::A.ZJ.C, state);
            }
            if (horizontal.HE)
            {
                DL state = horizontal.IE ? DL.A : DL.D;
                skin.EC(canvas, horizontal.ZD, global::A.ZJ.A, state);
                skin.EC(canvas, horizontal.AE, global::A.ZJ.B, state);
                skin.EC(canvas, horizontal.DE, global::A.ZJ.E, state);
                skin.EC(canvas, horizontal.EE, global::A.ZJ.F, state);
                skin.EC(canvas, horizontal.BE, global::A.ZJ.C, state);
            }
            if (!this.layout.KD.I)
            {
                skin.FC(canvas, this.layout.KD);
            }
        }

        /// <summary>Fills the border ring of the layout's border width with a brush.</summary>
        protected void NO(QJ canvas, DJ bounds, GJ brush)
        {
            int width = this.layout.OD;
            canvas.NB(new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB + width), brush);
            canvas.NB(new DJ(bounds.IB, bounds.MB - width, bounds.LB, bounds.MB), brush);
            canvas.NB(new DJ(bounds.IB, bounds.KB + width, bounds.IB + width, bounds.MB - width), brush);
            canvas.NB(new DJ(bounds.LB - width, bounds.KB + width, bounds.LB, bounds.MB - width), brush);
        }

        protected override void UJ(IntPtr handle)
        {
            base.UJ(handle);
            this.UpdateBars();
        }

        /// <summary>Reads the window's bars; true when one changed.</summary>
        private bool UpdateBars()
        {
            bool changed = false;
            this.updating = true;
            try
            {
                changed |= this.UpdateBar(this.layout.JD, 1);
                changed |= this.UpdateBar(this.layout.HD, 0);
            }
            finally
            {
                this.updating = false;
            }
            return changed;
        }

        private bool UpdateBar(MH bar, int kind)
        {
            JJ info = new JJ();
            info.A = (uint)Marshal.SizeOf(typeof(JJ));
            info.B = 23;
            bool visible = bar.HE;
            int position = bar.VD;
            if (CD.A(this.OJ, kind, ref info))
            {
                bar.QD(info.ml, info.mm, info.D, info.C);
            }
            bar.IE = CD.yx(this.OJ);
            this.EL(bar);
            return visible != bar.HE || position != bar.VD;
        }

        private void OnNcCalcSize(ref N message)
        {
            if (message.C == IntPtr.Zero)
            {
                this.PL(ref message);
                return;
            }
            CD.EC calcSize = (CD.EC)Marshal.PtrToStructure(message.B, typeof(CD.EC));
            DJ windowRect = global::A.J.M(calcSize.A);
            DJ size = new DJ(windowRect.TB, windowRect.UB);
            this.UK(this.layout);
            this.layout.DD(size);
            DJ client = this.layout.LD;
            client.U(windowRect.HB, windowRect.JB);
            calcSize.A = global::A.J.N(client);
            Marshal.StructureToPtr(calcSize, message.B, false);
            message.D = new IntPtr(WVR_REDRAW);
        }

        private void OnNcHitTest(ref N message)
        {
            EJ point = global::A.J.R(message.A, global::A.J.H(message.B));
            int hit = this.layout.ED(point);
            if (hit == HTCLIENT || hit == 0)
            {
                this.PL(ref message);
                return;
            }
            message.D = new IntPtr(hit);
        }

        private void PaintFrame(IntPtr region)
        {
            D skin = this.GJ as D;
            if (skin == null)
            {
                return;
            }
            IntPtr hdc = CD.E(this.OJ);
            try
            {
                DJ bounds = global::A.J.Y(this.OJ);
                DJ client = this.layout.LD;
                QJ canvas = skin.IB(bounds.SB);
                canvas.CB(client);
                this.SK(canvas, bounds, region);
                CD.J(hdc, client.IB, client.KB, client.LB, client.MB);
                canvas.XB(hdc, bounds);
            }
            finally
            {
                CD.F(this.OJ, hdc);
            }
        }
    }
}
