/*
 * Skins the two scroll bars and the border of a control's non-client area and drives them from
 * window messages. QJ routes paint, size, hit-test, mouse, timer, enable and print messages to
 * handlers. Painting composes the bars through SK on one skin canvas and copies only the border
 * strips to the window. The LB methods answer scroll queries and updates from vertBar and horzBar,
 * not from the window. AL, WK and YK share buttons, activeBar, activePart, capturing and
 * dragOffset, and PO turns part activity into scroll messages. UJ calls QO to load bar state and
 * VJ calls RO to write it back.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;

using TelsaNex.Drawing;
using Msg=System.Windows.Forms.Message;

namespace A {
    /// <summary>
    /// Subclasses customise painting, layout and mouse handling through the virtual SK, TK, UK, VK,
    /// WK, XK, YK, ZK, AL, BL, CL, DL and EL members; the base versions below give the default bar
    /// behaviour.
    /// </summary>
    abstract class NB : L, LB {
        Control control;
        F skin;
        /// <summary>
        /// Layout passed to the constructor; it supplies both bar objects (JD, HD), hit testing
        /// (ED), border margins (ID) and the client rectangle (LD) that TK returns.
        /// </summary>
        KH metrics;
        XH horzBar;
        MN vertBar;
        /// <summary>
        /// Bar under the pointer or being pressed; set by ZK and AL, and null when the pointer is
        /// outside both bars.
        /// </summary>
        MH activeBar;
        /// <summary>
        /// Mouse buttons held, set and cleared by both the client and non-client down and up
        /// handlers; OnTimer and WK read it.
        /// </summary>
        MouseButtons buttons;
        /// <summary>
        /// trackingLeave is set after VL runs on the first non-client move and cleared on
        /// WM_NCMOUSELEAVE, so CL runs once per entry; capturing lasts from a press on a bar in AL
        /// until the left release in YK.
        /// </summary>
        bool trackingLeave, capturing;
        /// <summary>
        /// Part of activeBar under the pointer or pressed; TG.A is the reset value and DrawPart
        /// draws nothing for it.
        /// </summary>
        TG activePart;
        int hitTest;
        /// <summary>
        /// Computed in AL from the press point and the thumb rectangle's origin (BE.OB), combined
        /// with each new point in WK to place the thumb, and reset to EJ.J in YK.
        /// </summary>
        EJ dragOffset;
        bool registered;
        /// <summary>
        /// PO sets this to its redraw argument while it sends scroll messages and then restores
        /// true; MK draws only while it is true.
        /// </summary>
        bool redrawOnSet;
        /// <summary>
        /// True only inside PO; exposed as XO so subclasses can see that a PO call is in progress.
        /// </summary>
        bool notifying;
        /// <summary>
        /// Set once the thumb is dragged in WK; PO then sends code 5 instead of 4, and YK clears it
        /// before the final notification.
        /// </summary>
        bool thumbTracking;
        /// <summary>
        /// AL passes ScrollDelay for the first timer tick and OnTimer passes ScrollInterval for
        /// each later one while Left stays held; BorderWidth is the fixed margin NO uses.
        /// </summary>
        const int
        ScrollTimerId  = 6503,
        ScrollDelay    = 250,
        ScrollInterval = 60,
        BorderWidth    = 2;
        const int
        WM_ENABLE          = 0x000A,
        WM_NCCALCSIZE      = 0x0083,
        WM_NCHITTEST       = 0x0084,
        WM_NCPAINT         = 0x0085,
        WM_NCMOUSEMOVE     = 0x00A0,
        WM_NCLBUTTONDOWN   = 0x00A1,
        WM_NCLBUTTONUP     = 0x00A2,
        WM_NCLBUTTONDBLCLK = 0x00A3,
        WM_NCRBUTTONDOWN   = 0x00A4,
        WM_NCRBUTTONUP     = 0x00A5,
        WM_TIMER           = 0x0113,
        WM_MOUSEMOVE       = 0x0200,
        WM_LBUTTONDOWN     = 0x0201,
        WM_LBUTTONUP       = 0x0202,
        WM_NCMOUSELEAVE    = 0x02A2,
        WM_PRINT           = 0x0317,
        PRF_NONCLIENT      = 0x0002,
        RGN_COPY           = 5,
        HTCLIENT           = 1,
        HTCAPTION          = 2,
        HTSYSMENU          = 3,
        HTMENU             = 5,
        HTHSCROLL          = 6,
        HTVSCROLL          = 7;
        const uint
        WM_HSCROLL         = 0x0114,
        WM_VSCROLL         = 0x0115,
        DCX_WINDOW         = 0x0001,
        DCX_CACHE          = 0x0002,
        DCX_CLIPSIBLINGS   = 0x0010,
        TME_LEAVE          = 0x0002,
        TME_NONCLIENT      = 0x0010;
        [Flags]
        internal enum MB {
            A = 0,
            B = 1 << 0,
            C = 1 << 1,
            D = 1 << 2,
            E = 1 << 3,
            F = 1 << 4
        }
        /// <summary>
        /// Takes both bars from the layout and starts them enabled or disabled to match the
        /// control; visibility is set later by QO.
        /// </summary>
        public NB(Control target, KH layout):base(target) {
            redrawOnSet=true;
            this.control=target;
            this.metrics=layout;
            thumbTracking = false;
            bool enabled = this.control.Enabled;
            vertBar = layout.JD; vertBar.IE = enabled;
            horzBar = layout.HD; horzBar.IE = enabled;
        }
        public override void FJ() {
            base.FJ();
            if(HJ) UL();
        }
        /// <summary>
        /// The cast to F means a value of any other type throws InvalidCastException before the
        /// base setter runs.
        /// </summary>
        public override object GJ {
            get {return skin;}
            set {
                skin=(F)value;
                base.GJ = value;
            }
        }
        /// <summary>
        /// Calls MI.W and clears registered so that a later QO runs its setup again.
        /// </summary>
        public override void EJ() {
            MI.W(this);
            registered = false;
            base.EJ();
        }
        /// <summary>
        /// Bar 0 is horizontal, 1 vertical and 3 both; bar 2 returns false. A flags value of 0
        /// enables the chosen bars and any other value disables them.
        /// </summary>
        bool LB.JK(IntPtr hwnd, int bar, uint flags) {
            if(bar == 2)
            return false;
            if(bar == 0||bar == 3)
            horzBar.IE = (flags == 0);
            if(bar == 1||bar == 3)
            vertBar.IE = (flags == 0);
            return true;
        }
        /// <summary>
        /// Bar 0 or 1 always updates and counts as a change; bar 3 touches only a bar whose
        /// visibility differs. Example: bar 3, show true, horizontal visible, vertical hidden: only
        /// the vertical bar changes and UL runs once.
        /// </summary>
        bool LB.IK(IntPtr hwnd, int bar, bool show) {
            if(bar == 2)
            return false;
            bool changed = false;
            if(bar == 0||(bar == 3 && show != horzBar.HE)) {
                horzBar.HE = show;
                changed = true;
            }
            if(bar == 1||(bar == 3 && show != vertBar.HE)) {
                vertBar.HE = show;
                changed = true;
            }
            if(changed)
            UL();
            return true;
        }
        /// <summary>
        /// Keeps the range (TD, UD) and page (WD) and replaces only the position; any bar other
        /// than 1 or 2 goes to the horizontal bar. The return is XD as QD leaves it, not the raw
        /// argument.
        /// </summary>
        int LB.KK(IntPtr hwnd, int bar, int position, bool redraw) {
            if(bar == 2)
            return 0;
            MH target;
            if(bar == 1)
            target = vertBar;
            else
            target = horzBar;
            target.QD(target.TD, target.UD, position, target.WD);
            // A disabled control draws the thumb in DL.D.
            DL state = control.Enabled ? global::A.DL.A : global::A.DL.D;
            if(redraw)
            DrawPart(target, TG.D, state);
            return target.XD;
        }
        /// <summary>
        /// Fills only fields whose bit is set in info.B: 4 position (XD), 2 page (WD), 16 YD, 1
        /// range (TD, UD). A mask of 23 = 16+4+2+1 fills all four.
        /// </summary>
        bool LB.LK(IntPtr hwnd, int bar, ref JJ info) {
            if(bar == 2)
            return false;
            MH target;
            if(bar == 1)
            target = vertBar;
            else
            target = horzBar;
            if((info.B & 4)!=0)
            info.D = target.XD;
            if((info.B & 2)!=0)
            info.C = target.WD;
            if((info.B & 16)!=0)
            info.E = target.YD;
            if((info.B & 1)!=0) {
                info.ml = target.TD;
                info.mm = target.UD;
            }
            return true;
        }
        /// <summary>
        /// Fields whose mask bit is clear keep the bar's current values; bit 16 is read by LK but
        /// not applied here. EL lets subclasses react before the thumb is drawn, and the returned
        /// position is XD after QD.
        /// </summary>
        int LB.MK(IntPtr hwnd, int bar, ref JJ info, bool redraw) {
            if(bar == 2)
            return 0;
            MH target;
            if(bar == 1)
            target = vertBar;
            else
            target = horzBar;
            int position = target.XD, minimum = target.TD, maximum = target.UD, page = target.WD;
            if((info.B & 4)!=0)
            position = info.D;
            if((info.B & 2)!=0)
            page = info.C;
            if((info.B & 1)!=0) {
                minimum = info.ml;
                maximum = info.mm;
            }
            target.QD(minimum, maximum, position, page);
            EL(target);
            DL state = control.Enabled ? global::A.DL.A : global::A.DL.D;
            if(redrawOnSet)
            DrawPart(target, TG.D, state);
            return target.XD;
        }
        /// <summary>
        /// Handles the listed messages itself and passes every other message to the base.
        /// </summary>
        protected override void QJ(ref Msg m) {
            switch(m.Msg) {
                case WM_NCPAINT: {
                    OnNcPaint(ref m);
                    break;
                }
                case WM_NCCALCSIZE: {
                    OnNcCalcSize(ref m);
                    break;
                }
                case WM_TIMER: {
                    OnTimer(ref m);
                    break;
                }
                case WM_NCHITTEST: {
                    OnNcHitTest(ref m);
                    break;
                }
                case WM_MOUSEMOVE: {
                    OnMouseMove(ref m);
                    break;
                }
                case WM_ENABLE: {
                    OnEnable(ref m);
                    break;
                }
                case WM_LBUTTONDOWN: {
                    OnLButtonDown(ref m);
                    break;
                }
                case WM_LBUTTONUP: {
                    OnLButtonUp(ref m);
                    break;
                }
                case WM_NCMOUSEMOVE: {
                    OnNcMouseMove(ref m);
                    break;
                }
                case WM_NCLBUTTONUP: {
                    OnNcLButtonUp(ref m);
                    break;
                }
                case WM_NCLBUTTONDOWN: {
                    OnNcLButtonDown(ref m);
                    break;
                }
                // A non-client double click is handled as a second press, so it starts the same
                // capture and repeat as a single click.
                case WM_NCLBUTTONDBLCLK: {
                    OnNcLButtonDown(ref m);
                    break;
                }
                case WM_NCRBUTTONUP: {
                    OnNcRButtonUp(ref m);
                    break;
                }
                case WM_NCRBUTTONDOWN: {
                    OnNcRButtonDown(ref m);
                    break;
                }
                case WM_NCMOUSELEAVE: {
                    OnNcMouseLeave(ref m);
                    break;
                }
                case WM_PRINT: {
                    OnPrint(ref m);
                    break;
                }
                default:
                base.QJ(ref m);
                break;
            }
        }
        /// <summary>
        /// Lets the base print first. Only when the lParam flags include PRF_NONCLIENT does it draw
        /// the frame through SK onto a canvas sized to the window and hand it the wParam device
        /// context.
        /// </summary>
        void OnPrint(ref Msg m) {
            base.QJ(ref m);
            int flags = global::A.J.p(m.LParam);
            if((flags & PRF_NONCLIENT)!=0) {
                IntPtr hdc = m.WParam;
                DJ bounds = global::A.J.W(m.HWnd);
                QJ canvas = this.skin.IB(bounds.SB);
                canvas.Y(hdc);
                canvas.CB(this.metrics.LD);
                SK(canvas, bounds, IntPtr.Zero);
                canvas.AB();
                canvas.Z(hdc);
            }
        }
        /// <summary>
        /// When DJ.F holds for the window and clip rectangles, painting is left to PL. Otherwise
        /// the whole frame is composed on one canvas and only the border strips are copied to the
        /// window.
        /// </summary>
        void OnNcPaint(ref Msg m) {
            DJ bounds = global::A.J.V(m.HWnd), clip=global::A.J.X(m.HWnd);
            EJ origin = bounds.OB;
            if(global::A.DJ.F(bounds, clip)) {
                PL(ref m);
                return;
            }
            IntPtr
            region = IntPtr.Zero,
            hdc = CD.A(m.HWnd, IntPtr.Zero, DCX_WINDOW|DCX_CACHE|DCX_CLIPSIBLINGS);
            QJ canvas = skin.IB(bounds.SB);
            // A wParam of 1 asks for the whole frame. Any other value is an update region in
            // screen coordinates, which is copied and shifted by the window origin before it clips
            // both the device context and the canvas.
            if(global::A.J.p(m.WParam) != 1) {
                region = CD.L(0, 0, 0, 0);
                CD.K(region, m.WParam, IntPtr.Zero, RGN_COPY);
                CD.K(region, -origin.N, -origin.O);
                CD.zi(hdc, region);
                canvas.BB(region);
            }
            // Moves bounds to window-relative coordinates. Example: a window at (100,50) sized
            // 300x200 becomes (0,0)-(300,200).
            bounds.U(-origin.N, -origin.O);
            SK(canvas, bounds, IntPtr.Zero);
            // Copies the top and bottom strips across the full width and the side strips between
            // them, leaving the client area alone. With 2-pixel margins on that window: top
            // (0,0,300,2), left (0,2,2,198), right (298,2,300,198), bottom (0,198,300,200).
            Margins border = metrics.ID;
            canvas.XB(hdc, new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB+border.Top));
            canvas.XB(hdc, new DJ(bounds.IB, bounds.KB+border.Top, bounds.IB+border.Left, bounds.MB-border.Bottom));
            canvas.XB(hdc, new DJ(bounds.LB-border.Right, bounds.KB+border.Top, bounds.LB, bounds.MB-border.Bottom));
            canvas.XB(hdc, new DJ(bounds.IB, bounds.MB-border.Bottom, bounds.LB, bounds.MB));
            // Clipping is reset before the handle goes back to CD.F, and CD.V gets the region only
            // when one was made above.
            CD.zi(hdc, IntPtr.Zero);
            CD.F(m.HWnd, hdc);
            if(region != IntPtr.Zero)
            CD.V(region);
            // CM receives bounds shifted back to screen coordinates along with the original clip.
            if(CM != null) {
                bounds.U(origin.N, origin.O);
                CM.G(bounds, clip);
            }
            m.Result = IntPtr.Zero;
        }
        /// <summary>
        /// Works on the first rectangle of the lParam structure. The window size is laid out
        /// through TK, and the resulting client rectangle is shifted by the window's HB and JB and
        /// written back with WVR_REDRAW. Example: a window at (100,50) sized 300x200 with an LD of
        /// (2,2,298,198) yields a client of (102,52,398,248).
        /// </summary>
        void OnNcCalcSize(ref Msg m) {
            CD.EC calcSize = default(CD.EC);
            const int WVR_REDRAW = 0x0300;
            calcSize.A = (CD.WB)Marshal.PtrToStructure(m.LParam, typeof(CD.WB));
            DJ windowRect = global::A.J.M(calcSize.A);
            DJ size = new DJ(windowRect.TB, windowRect.UB), client=size;
            TK(size, ref client);
            client.U(windowRect.HB, windowRect.JB);
            calcSize.A = global::A.J.N(client);
            Marshal.StructureToPtr(calcSize.A, m.LParam, false);
            m.Result = new IntPtr(WVR_REDRAW);
        }
        /// <summary>
        /// Only ScrollTimerId is handled here; other timers go to the base. Once Left is released,
        /// CD.A is called with the id; while Left is held, ScrollInterval is set again and the
        /// active part is notified again with redraw.
        /// </summary>
        void OnTimer(ref Msg m) {
            int id = global::A.J.p(m.WParam);
            if(id == ScrollTimerId) {
                if((buttons&MouseButtons.Left)==0)
                CD.A(m.HWnd, new UIntPtr((uint)ScrollTimerId));
                else {
                    CD.G(m.HWnd, new UIntPtr((uint)ScrollTimerId), ScrollInterval, IntPtr.Zero);
                    if(activeBar != null)
                    PO(activeBar, activePart, true);
                }
            } else
            base.QJ(ref m);
        }
        /// <summary>
        /// Stores the result of VK in hitTest; HTCLIENT hits go to PL and any other value becomes
        /// the message result.
        /// </summary>
        void OnNcHitTest(ref Msg m) {
            EJ point = global::A.J.R(m.HWnd, global::A.J.H(m.LParam));
            VK(point, out hitTest);
            if(hitTest == HTCLIENT) {
                PL(ref m);
                return;
            }
            m.Result = new IntPtr(hitTest);
        }
        /// <summary>
        /// A hit of 0 in wParam is recomputed from the layout. CL and VL run only on the first move
        /// after a leave.
        /// </summary>
        void OnNcMouseMove(ref Msg m) {
            EJ point = global::A.J.R(m.HWnd, m.LParam);
            int hit = global::A.J.p(m.WParam);
            if(hit == 0)
            hit = metrics.ED(point);
            if(!trackingLeave) {
                CL(point, buttons, hit);
                VL(TME_LEAVE|TME_NONCLIENT);
                trackingLeave = true;
            }
            ZK(point, buttons, hit);
        }
        /// <summary>
        /// Left is recorded in buttons even for menu hits, which go to the base instead of AL.
        /// </summary>
        void OnNcLButtonDown(ref Msg m) {
            EJ point = global::A.J.R(m.HWnd, m.LParam);
            int hit = global::A.J.p(m.WParam);
            if(hit == 0)
            hit = metrics.ED(point);
            buttons|=MouseButtons.Left;
            if(hit == HTSYSMENU||hit == HTMENU) {
                base.QJ(ref m);
                return;
            }
            AL(point, MouseButtons.Left, hit);
        }
        void OnNcLButtonUp(ref Msg m) {
            EJ point = global::A.J.R(m.HWnd, m.LParam);
            int hit = global::A.J.p(m.WParam);
            buttons&=~MouseButtons.Left;
            BL(point, MouseButtons.Left, hit);
        }
        /// <summary>
        /// A right press on the caption calls CD.A with a fixed value and then the base, skipping
        /// AL.
        /// </summary>
        void OnNcRButtonDown(ref Msg m) {
            EJ point = global::A.J.R(m.HWnd, m.LParam);
            int hit = global::A.J.p(m.WParam);
            if(hit == 0)
            hit = metrics.ED(point);
            buttons|=MouseButtons.Right;
            if(hit == HTCAPTION) {
                CD.A(this.OJ, 14595u, 1, IntPtr.Zero);
                base.QJ(ref m);
                return;
            }
            AL(point, MouseButtons.Right, hit);
        }
        /// <summary>
        /// Caption releases go to the base, matching OnNcRButtonDown; other releases reach BL.
        /// </summary>
        void OnNcRButtonUp(ref Msg m) {
            EJ point = global::A.J.R(m.HWnd, m.LParam);
            int hit = global::A.J.p(m.WParam);
            buttons&=~MouseButtons.Right;
            if(hit == HTCAPTION) {
                base.QJ(ref m);
                return;
            }
            BL(point, MouseButtons.Right, hit);
        }
        /// <summary>
        /// Ends leave tracking so the next non-client move calls CL and VL again, then runs the DL
        /// hook.
        /// </summary>
        void OnNcMouseLeave(ref Msg m) {
            trackingLeave=false;
            DL();
        }
        /// <summary>
        /// The base handles the message first; a non-zero wParam means enabled and is applied to
        /// both bars before TL.
        /// </summary>
        void OnEnable(ref Msg m) {
            base.QJ(ref m);
            bool enabled=m.WParam != IntPtr.Zero;
            vertBar.IE = enabled;
            horzBar.IE = enabled;
            TL();
        }
        /// <summary>
        /// While capturing, moves do not reach the base, but WK still gets every move.
        /// </summary>
        void OnMouseMove(ref Msg m) {
            if(!capturing)
            base.QJ(ref m);
            EJ point = global::A.J.H(m.LParam);
            WK(point, buttons);
        }
        /// <summary>
        /// With HL at its default of true the base always gets the press; an override returning
        /// false withholds it during capture.
        /// </summary>
        void OnLButtonDown(ref Msg m) {
            if(HL||!capturing)
            base.QJ(ref m);
            EJ point = global::A.J.H(m.LParam);
            buttons|=MouseButtons.Left;
            XK(point, MouseButtons.Left);
        }
        void OnLButtonUp(ref Msg m) {
            if(HL||!capturing)
            base.QJ(ref m);
            EJ point = global::A.J.H(m.LParam);
            buttons&=~MouseButtons.Left;
            YK(point, MouseButtons.Left);
        }
        /// <summary>
        /// Runs only when disposing and KJ is false; MI.W is called only if the control still has a
        /// handle.
        /// </summary>
        protected override void RJ(bool disposing) {
            if(disposing&&!KJ) {
                if(control.IsHandleCreated) {
                    MI.W(this);
                }
                control = null;
                skin = null;
                horzBar = null;
                vertBar = null;
            }
            base.RJ(disposing);
        }
        protected override void UJ(IntPtr handle) {
            base.UJ(handle);
            QO();
        }
        protected override void VJ(IntPtr handle) {
            base.VJ(handle);
            RO();
        }
        protected override void TJ() {
            base.TJ();
            registered = false;
        }
        /// <summary>
        /// Draws five pieces per visible bar (ZD, AE, DE, EE, BE) in DL.A when enabled or DL.D when
        /// not, then draws KD unless KD.I holds, passing GK.A when IL holds.
        /// </summary>
        protected virtual void SK(QJ canvas, DJ bounds, IntPtr clip) {
            if(vertBar.HE) {
                DL state = vertBar.IE ? global::A.DL.A : global::A.DL.D;
                skin.DC(canvas, vertBar.ZD, global::A.ZJ.A, state);
                skin.DC(canvas, vertBar.AE, global::A.ZJ.B, state);
                skin.DC(canvas, vertBar.DE, global::A.ZJ.E, state);
                skin.DC(canvas, vertBar.EE, global::A.ZJ.F, state);
                skin.DC(canvas, vertBar.BE, global::A.ZJ.C, state);
            }
            if(horzBar.HE) {
                DL state = horzBar.IE ? global::A.DL.A : global::A.DL.D;
                skin.EC(canvas, horzBar.ZD, global::A.ZJ.A, state);
                skin.EC(canvas, horzBar.AE, global::A.ZJ.B, state);
                skin.EC(canvas, horzBar.DE, global::A.ZJ.E, state);
                skin.EC(canvas, horzBar.EE, global::A.ZJ.F, state);
                skin.EC(canvas, horzBar.BE, global::A.ZJ.C, state);
            }
            if(!metrics.KD.I) {
                if(IL)
                skin.FC(canvas, metrics.KD, GK.A);
                else
                skin.FC(canvas, metrics.KD);
            }
        }
        /// <summary>
        /// UK must run first so the skin values are in the layout before DD computes it; client is
        /// then taken from LD.
        /// </summary>
        protected virtual void TK(DJ size, ref DJ client) {
            UK(metrics);
            metrics.DD(size);
            client = metrics.LD;
        }
        /// <summary>
        /// Copies the skin's GC and HC into the layout's MD and ND; OB's override calls this first.
        /// </summary>
        protected virtual void UK(KH layout) {
            layout.MD = skin.GC;
            layout.ND = skin.HC;
        }
        protected virtual void VK(EJ point, out int hit) {
            hit = metrics.ED(point);
        }
        /// <summary>
        /// Acts only while capturing with exactly Left held (Left plus Right fails the test) and
        /// the thumb pressed. It moves the thumb, sends a notification without redraw and draws the
        /// thumb in DL.C.
        /// </summary>
        protected virtual void WK(EJ point, MouseButtons pressed) {
            if(capturing&&buttons == MouseButtons.Left&&activePart == TG.D) {
                thumbTracking = true;
                activeBar.RD(global::A.EJ.H(point, global::A.EJ.D(dragOffset)));
                PO(activeBar, TG.D, false);
                DrawPart(activeBar, TG.D, global::A.DL.C);
            }
        }
        protected virtual void XK(EJ point, MouseButtons pressed) {}
        /// <summary>
        /// A left release during capture draws the part in DL.B and ends capture. For the thumb it
        /// also sends a final notification, and because thumbTracking is cleared first, that
        /// notification carries code 4, not 5.
        /// </summary>
        protected virtual void YK(EJ point, MouseButtons pressed) {
            if(capturing&&pressed == MouseButtons.Left) {
                DrawPart(activeBar, activePart, global::A.DL.B);
                capturing=false;
                thumbTracking = false;
                dragOffset=global::A.EJ.J;
                if(GL)
                CD.F();
                if(activePart == TG.D)
                PO(activeBar, TG.D, true);
            }
        }
        /// <summary>
        /// Outside both bars, the previous part is redrawn in DL.A and activeBar is cleared. Hover
        /// changes are tracked only when no button is held: the old part is redrawn in DL.A and the
        /// new one in DL.B.
        /// </summary>
        protected virtual void ZK(EJ point, MouseButtons pressed, int hit) {
            if(hit == HTVSCROLL)
            activeBar = vertBar;
            else if(hit == HTHSCROLL)
            activeBar = horzBar;
            else {
                if(activeBar != null) {
                    DrawPart(activeBar, activePart, global::A.DL.A);
                    activeBar = null;
                    activePart = TG.A;
                }
                return;
            }
            if(pressed == MouseButtons.None) {
                TG part=activeBar.ED(point);
                if(part != activePart) {
                    DrawPart(activeBar, activePart, global::A.DL.A);
                    DrawPart(activeBar, part, global::A.DL.B);
                    activePart = part;
                }
            }
        }
        /// <summary>
        /// Left only: the pressed part is drawn in DL.C and notified at once, and capture starts.
        /// For any part but the thumb, the repeat timer starts with ScrollDelay, and OnTimer then
        /// repeats with ScrollInterval.
        /// </summary>
        protected virtual void AL(EJ point, MouseButtons pressed, int hit) {
            if(pressed == MouseButtons.Left) {
                if(hit == HTVSCROLL)
                activeBar = vertBar;
                else if(hit == HTHSCROLL)
                activeBar = horzBar;
                else
                activeBar = null;
                if(activeBar != null) {
                    activePart = activeBar.ED(point);
                    DrawPart(activeBar, activePart, global::A.DL.C);
                    PO(activeBar, activePart, true);
                    dragOffset = global::A.EJ.H(point, global::A.EJ.D(activeBar.BE.OB));
                    capturing = true;
                    if(GL)
                    CD.H(OJ);
                    if(activePart != TG.D)
                    CD.G(OJ, new UIntPtr((uint)ScrollTimerId), ScrollDelay, IntPtr.Zero);
                }
            }
        }
        protected virtual void BL(EJ point, MouseButtons pressed, int hit) {}
        protected virtual void CL(EJ point, MouseButtons pressed, int hit) {}
        /// <summary>
        /// During capture the pressed part keeps its look when the pointer leaves.
        /// </summary>
        protected virtual void DL() {
            if(!capturing) {
                if(activeBar != null)
                DrawPart(activeBar, activePart, global::A.DL.A);
                activePart = TG.A;
            }
        }
        protected virtual void EL(MH bar) {}
        /// <summary>
        /// Fills the same four border strips as OnNcPaint, but with a fixed BorderWidth of 2 and a
        /// single colour.
        /// </summary>
        protected void NO(QJ canvas, DJ bounds, GJ color) {
            Margins border = new Margins(BorderWidth);
            canvas.NB(new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB+border.Top), color);
            canvas.NB(new DJ(bounds.IB, bounds.KB+border.Top, bounds.IB+border.Left, bounds.MB-border.Bottom), color);
            canvas.NB(new DJ(bounds.LB-border.Right, bounds.KB+border.Top, bounds.LB, bounds.MB-border.Bottom), color);
            canvas.NB(new DJ(bounds.IB, bounds.MB-border.Bottom, bounds.LB, bounds.MB), color);
        }
        /// <summary>
        /// Skips TG.A and hidden or disabled bars. Thumb and track parts redraw the whole track
        /// area CE, and for a track part the thumb is drawn in DL.A. If part matches no case,
        /// bounds stays the whole window rectangle and that whole area is copied.
        /// </summary>
        void DrawPart(MH bar, TG part, DL state) {
            if(part == TG.A||!bar.IE||!bar.HE)
            return;
            IntPtr hdc=CD.A(OJ, IntPtr.Zero, DCX_WINDOW|DCX_CACHE|DCX_CLIPSIBLINGS);
            DJ bounds=global::A.J.V(OJ);
            QJ canvas=skin.IB(bounds.SB);
            // SG.B selects the vertical bar's rectangles and DC; anything else uses the horizontal
            // bar and EC.
            if(bar.SD == SG.B) {
                switch(part) {
                    case TG.B: {
                        bounds = vertBar.ZD;
                        skin.DC(canvas, bounds, global::A.ZJ.A, state);
                        break;
                    }
                    case TG.C: {
                        bounds = vertBar.AE;
                        skin.DC(canvas, bounds, global::A.ZJ.B, state);
                        break;
                    }
                    case TG.D: {
                        bounds = vertBar.CE;
                        skin.DC(canvas, vertBar.DE, global::A.ZJ.E, global::A.DL.A);
                        skin.DC(canvas, vertBar.EE, global::A.ZJ.F, global::A.DL.A);
                        skin.DC(canvas, vertBar.BE, global::A.ZJ.C, state);
                        break;
                    }
                    case TG.E:
                    case TG.F: {
                        bounds = vertBar.CE;
                        skin.DC(canvas, vertBar.DE, global::A.ZJ.E, state);
                        skin.DC(canvas, vertBar.EE, global::A.ZJ.F, state);
                        skin.DC(canvas, vertBar.BE, global::A.ZJ.C, global::A.DL.A);
                        break;
                    }
                }
            } else {
                switch(part) {
                    case TG.B: {
                        bounds = horzBar.ZD;
                        skin.EC(canvas, bounds, global::A.ZJ.A, state);
                        break;
                    }
                    case TG.C: {
                        bounds = horzBar.AE;
                        skin.EC(canvas, bounds, global::A.ZJ.B, state);
                        break;
                    }
                    case TG.D: {
                        bounds = horzBar.CE;
                        skin.EC(canvas, horzBar.DE, global::A.ZJ.E, global::A.DL.A);
                        skin.EC(canvas, horzBar.EE, global::A.ZJ.F, global::A.DL.A);
                        skin.EC(canvas, horzBar.BE, global::A.ZJ.C, state);
                        break;
                    }
                    case TG.E:
                    case TG.F: {
                        bounds = horzBar.CE;
                        skin.EC(canvas, horzBar.DE, global::A.ZJ.E, state);
                        skin.EC(canvas, horzBar.EE, global::A.ZJ.F, global::A.DL.A);
                        skin.EC(canvas, horzBar.BE, global::A.ZJ.C, global::A.DL.A);
                        break;
                    }
                }
            }
            canvas.XB(hdc, bounds);
            CD.F(OJ, hdc);
        }
        /// <summary>
        /// Redraws the full frame from metrics.GD with the same strip copying as OnNcPaint, but
        /// without clip region handling.
        /// </summary>
        protected virtual void FL() {
            IntPtr hdc = CD.A(OJ, IntPtr.Zero, DCX_WINDOW|DCX_CACHE|DCX_CLIPSIBLINGS);
            Rectangle bounds = global::A.DJ.H(metrics.GD);
            QJ canvas = skin.IB(bounds.Size);
            SK(canvas, global::A.DJ.H(bounds), IntPtr.Zero);
            Margins border = metrics.ID;
            canvas.XB(hdc, new DJ(bounds.Left, bounds.Top, bounds.Right, bounds.Top+border.Top));
            canvas.XB(hdc, new DJ(bounds.Left, bounds.Top+border.Top, bounds.Left+border.Left, bounds.Bottom-border.Bottom));
            canvas.XB(hdc, new DJ(bounds.Right-border.Right, bounds.Top+border.Top, bounds.Right, bounds.Bottom-border.Bottom));
            canvas.XB(hdc, new DJ(bounds.Left, bounds.Bottom-border.Bottom, bounds.Right, bounds.Bottom));
            CD.F(OJ, hdc);
        }
        /// <summary>
        /// Maps the part to a scroll code, sent as WM_VSCROLL when bar.SD is SG.B and as WM_HSCROLL
        /// otherwise: B 0, C 1, E 2, F 3, thumb 4, or 5 while dragging, with YD in the high word.
        /// Example: YD 37 while dragging gives 5|(37*0x10000) = 0x250005.
        /// </summary>
        public void PO(MH bar, TG part, bool redraw) {
            redrawOnSet=redraw;
            notifying = true;
            switch(part) {
                case TG.B: {
                    if(bar.SD == SG.B)
                    CD.B(OJ, WM_VSCROLL, 0, IntPtr.Zero);
                    else
                    CD.B(OJ, WM_HSCROLL, 0, IntPtr.Zero);
                    break;
                }
                case TG.C: {
                    if(bar.SD == SG.B)
                    CD.B(OJ, WM_VSCROLL, 1, IntPtr.Zero);
                    else
                    CD.B(OJ, WM_HSCROLL, 1, IntPtr.Zero);
                    break;
                }
                case TG.E: {
                    if(bar.SD == SG.B)
                    CD.B(OJ, WM_VSCROLL, 2, IntPtr.Zero);
                    else
                    CD.B(OJ, WM_HSCROLL, 2, IntPtr.Zero);
                    break;
                }
                case TG.F: {
                    if(bar.SD == SG.B)
                    CD.B(OJ, WM_VSCROLL, 3, IntPtr.Zero);
                    else
                    CD.B(OJ, WM_HSCROLL, 3, IntPtr.Zero);
                    break;
                }
                case TG.D: {
                    if(bar.SD == SG.B) {
                        if(!thumbTracking)
                        CD.B(OJ, WM_VSCROLL, 4|(bar.YD*0x10000), IntPtr.Zero);
                        else
                        CD.B(OJ, WM_VSCROLL, 5|(bar.YD*0x10000), IntPtr.Zero);
                    } else {
                        if(!thumbTracking)
                        CD.B(OJ, WM_HSCROLL, 4|(bar.YD*0x10000), IntPtr.Zero);
                        else
                        CD.B(OJ, WM_HSCROLL, 5|(bar.YD*0x10000), IntPtr.Zero);
                    }
                    break;
                }
            }
            // Every non-thumb notification, including one for an unmatched part, is followed by
            // code 8; thumb notifications send none.
            if(part != TG.D) {
                if(bar.SD == SG.B)
                CD.B(OJ, WM_VSCROLL, 8, IntPtr.Zero);
                else
                CD.B(OJ, WM_HSCROLL, 8, IntPtr.Zero);
            }
            // Both flags are restored after sending, so redrawOnSet is true outside PO.
            redrawOnSet = true;
            notifying = false;
        }
        /// <summary>
        /// Runs once until registered is cleared. Mask 23 (1+2+4+16) requests range, page, position
        /// and YD; bar 1 fills the vertical bar and bar 0 the horizontal one. Visibility comes from
        /// two bits of the window style read with index -16.
        /// </summary>
        public void QO() {
            if(!registered) {
                JJ info = default(JJ);
                info.A = (uint)Marshal.SizeOf(typeof(JJ));
                int style = global::A.J.D(OJ, -16);
                bool enabled=control.Enabled;
                info.B = 23;
                CD.A(OJ, 1, ref info);
                vertBar.QD(info.ml, info.mm, info.D, info.C);
                vertBar.HE = !((style&(0x00200000))==0);
                vertBar.IE = enabled;
                info.B = 23;
                CD.A(OJ, 0, ref info);
                horzBar.QD(info.ml, info.mm, info.D, info.C);
                horzBar.HE = !((style&(0x00100000))==0);
                horzBar.IE = enabled;
                MI.V(this);
                registered = true;
            }
        }
        /// <summary>
        /// Always clears registered and calls MI.W. Unless GM holds, each visible bar's range, page
        /// and position go back to the window with mask 23 and a final argument of false.
        /// </summary>
        protected void RO() {
            JJ info = default(JJ);
            info.A = (uint)Marshal.SizeOf(typeof(JJ));
            MI.W(this);
            registered = false;
            if(!GM) {
                if(vertBar.HE) {
                    info.B = 23;
                    info.ml=vertBar.TD;
                    info.mm=vertBar.UD;
                    info.C = vertBar.WD;
                    info.D = vertBar.XD;
                    CD.A(OJ, 1, ref info, false);
                }
                if(horzBar.HE) {
                    info.B = 23;
                    info.ml = horzBar.TD;
                    info.mm = horzBar.UD;
                    info.C = horzBar.WD;
                    info.D = horzBar.XD;
                    CD.A(OJ, 0, ref info, false);
                }
            }
        }
        /// <summary>
        /// When true, AL calls CD.H and YK calls CD.F around a capture.
        /// </summary>
        protected virtual bool GL {
            get {return true;}
        }
        protected virtual bool HL {
            get {return true;}
        }
        protected MouseButtons SO {
            get {return buttons;}
        }
        /// <summary>
        /// True when the control's right and bottom edges meet the form's client size. For example,
        /// an 800x600 client with Right 800 and Bottom 600 draws KD with GK.A.
        /// </summary>
        protected virtual bool IL {
            get {
                Form form=control.FindForm();
                return form != null&&control.Right == form.ClientSize.Width&&control.Bottom == form.ClientSize.Height;
            }
        }
        protected KH TO {
            get {return metrics;}
        }
        protected MN UO {
            get {return vertBar;}
        }
        protected XH VO {
            get {return horzBar;}
        }
        protected bool WO {
            get {return capturing;}
        }
        protected bool XO {
            get {return notifying;}
        }
    }
}
