/*
 * Draws a vertical scroll bar window itself and drives it from paint, mouse, timer and scroll-info
 * messages. QJ routes each handled message to a WndProc_ method and passes everything else to
 * base.QJ. The range, page, position and part rectangles all live in _me: the SBM_ handlers read
 * and write its values, WM_SIZE and UJ hand it the window bounds, and the mouse handlers hit-test
 * against it. The hover, capture, state, drag_offset and tracking fields carry a press or drag
 * from one message to the next. PaintPart repaints one part, and SendScroll turns a part into a
 * WM_VSCROLL sent to the parent. GJ must be set before UJ runs, because UJ reads renderer.KD.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Windows.Forms;

namespace AquaSkin {
	internal sealed class CM : a {
		#region Constructors

		public CM(IntPtr target) : base(target) {
			// Starts unfocused; the WM_SETFOCUS and WM_KILLFOCUS handlers keep the flag current
			// afterwards.
			if(has_focus) has_focus = false;
			_me = new MN();
		}

		#endregion

		protected override void QJ(ref a.N msg) {
			switch(msg.ac) {
				case WM_SIZE: WndProc_SIZE(ref msg); break;
				case WM_SETFOCUS: WndProc_SETFOCUS(ref msg); break;
				case WM_KILLFOCUS: WndProc_KILLFOCUS(ref msg); break;
				case WM_PAINT: WndProc_PAINT(ref msg); break;
				case WM_ERASEBKGND: WndProc_ERASEBKGND(ref msg); break;
				case SBM_SETSCROLLINFO: WndProc_SETSCROLLINFO(ref msg); break;
				case SBM_GETSCROLLINFO: WndProc_GETSCROLLINFO(ref msg); break;
				case WM_TIMER: WndProc_TIMER(ref msg); break;
				case WM_MOUSEMOVE: WndProc_MOUSEMOVE(ref msg); break;
				case WM_LBUTTONDOWN:
				// A double click is handled as a second press, so fast repeated clicks on an arrow
				// still scroll each time.
				case WM_LBUTTONDBLCLK: WndProc_LBUTTONDOWN(ref msg); break;
				case WM_LBUTTONUP: WndProc_LBUTTONUP(ref msg); break;
				case WM_MOUSELEAVE: WndProc_MOUSELEAVE(ref msg); break;
				default: base.QJ(ref msg); break;
			}
		}
		private void WndProc_PAINT(ref a.N msg) {
			CD.KC paint;
			IntPtr hdc = CD.A(msg.A, out paint);
			// Parts are drawn only when rect.J holds, but CD.yq is still called with the same
			// paint structure on every path.
			DJ rect = J.M(paint.fr);
			if(rect.J) {
				DJ w = J.Y(msg.A);
				QJ rend = renderer.IB(w.SB);
				rend.BB(rect);
				// When CD.yx returns false, every part is drawn with DL.D instead of DL.A; _me.BE
				// is drawn last, after the other four parts.
				DL type = DL.A;
				if(!CD.yx(msg.A)) type = DL.D;
				renderer.ID(rend, _me.ZD, global::A.ZJ.A, type);
				renderer.ID(rend, _me.AE, global::A.ZJ.B, type);
				renderer.ID(rend, _me.DE, global::A.ZJ.E, type);
				renderer.ID(rend, _me.EE, global::A.ZJ.F, type);
				renderer.ID(rend, _me.BE, global::A.ZJ.C, type);
				rend.XB(hdc, rect);
			}
			CD.yq(msg.A, ref paint);
			msg.D = IntPtr.Zero;
		}
		private void WndProc_ERASEBKGND(ref a.N msg) {
			// A nonzero result tells Windows the background is already erased, so erasing is left
			// to WndProc_PAINT.
			msg.D = new IntPtr(1);
		}
		private void WndProc_SETSCROLLINFO(ref a.N msg) {
			// lParam points to a SCROLLINFO. Each value starts from _me's current one and is
			// replaced only when its flag is in the mask (info.B). For example, a mask of SIF_POS
			// with D = 30 keeps the range and page and passes position 30.
			JJ info = (JJ)Marshal.PtrToStructure(msg.B, typeof(JJ));
			int min = _me.TD;
			int max = _me.UD;
			int pos = _me.XD;
			int page = _me.WD;
			if((info.B & SIF_POS) != 0) pos = info.D;
			if((info.B & SIF_PAGE) != 0) page = info.C;
			if((info.B & SIF_RANGE) != 0) {
				min = info.ml;
				max = info.mm;
			}
			_me.QD(min, max, pos, page);
			// TG.D is repainted normal unless the cursor is over it, so a hover highlight is not
			// wiped.
			if(hover != TG.D) PaintPart(TG.D, DL.A);
			msg.D = new IntPtr(_me.XD);
		}
		private void WndProc_GETSCROLLINFO(ref a.N msg) {
			JJ info = (JJ)Marshal.PtrToStructure(msg.B, typeof(JJ));
			// Only the fields named in the caller's mask are filled in, then the struct is copied
			// back into the caller's buffer.
			if((info.B & SIF_POS) != 0) info.D = _me.XD;
			if((info.B & SIF_PAGE) != 0) info.C = _me.WD;
			if((info.B & SIF_TRACKPOS) != 0) info.E = _me.YD;
			if((info.B & SIF_RANGE) != 0) {
				info.ml = _me.TD;
				info.mm = _me.UD;
			}
			Marshal.StructureToPtr(info, msg.B, false);
			msg.D = new IntPtr(1);
		}
		private void WndProc_TIMER(ref a.N msg) {
			int id = J.p(msg.C);
			if(id == SCROLL_TIMER) {
				// When the left-button capture has ended, the timer is passed to CD.A and no
				// scroll is sent. While the button is held, the first repeat comes INITIAL_DELAY
				// (250 ms) after the press and later ones every REPEAT_DELAY (60 ms).
				if((capture & a.O.B) == 0) {
					CD.A(msg.A, new UIntPtr(SCROLL_TIMER));
					return;
				}
				CD.G(msg.A, new UIntPtr(SCROLL_TIMER), REPEAT_DELAY, IntPtr.Zero);
				SendScroll(hover);
				return;
			}
			base.QJ(ref msg);
		}
		private void WndProc_SIZE(ref a.N msg) {
			base.QJ(ref msg);
			// The new client size comes from lParam, and _me's layout is rebuilt from it after the
			// base handler runs.
			Size borders = global::A.EJ.D(J.H(msg.B));
			_me.DD(new DJ(borders));
		}
		private void WndProc_SETFOCUS(ref a.N msg) {
			base.QJ(ref msg);
			has_focus = true;
		}
		private void WndProc_KILLFOCUS(ref a.N msg) {
			base.QJ(ref msg);
			has_focus = false;
		}
		private void WndProc_MOUSEMOVE(ref a.N msg) {
			EJ point = J.H(msg.B);
			// On the first move after a leave, a button already held down counts as a press and
			// starts capture.
			if(state == 0) {
				state = LG.B;
				if((J.p(msg.C) & MK_LBUTTON) != 0) {
					state |= LG.C;
					capture = a.O.B;
				}
			}
			// A leave request fires only once, so tracking stops it being re-registered on every
			// move until WM_MOUSELEAVE clears it.
			if(!tracking) {
				CD.IC track;
				track = new CD.IC();
				// The size in bytes of the TRACKMOUSEEVENT structure, which differs between 32-bit and 64-bit processes.
				track.A = (uint)Marshal.SizeOf(typeof(CD.IC));
				track.fp = msg.A;
				track.B = TME_LEAVE;
				track.C = 0u;
				CD.A(ref track);
				tracking = true;
			}
			if(capture == 0) {
				TG part = _me.ED(point);
				// When the part under the cursor changes, the old part is drawn normal (DL.A) and
				// the new one highlighted (DL.B).
				if(part != hover) {
					if(hover != 0) PaintPart(hover, DL.A);
					hover = part;
					PaintPart(hover, DL.B);
				}
			} else if(!drag_offset.I && capture == a.O.B) {
				_me.RD(global::A.EJ.H(point, global::A.EJ.D(drag_offset)));
				PaintPart(TG.D, DL.C);
				SendScroll(TG.D);
			}
		}
		private void WndProc_LBUTTONDOWN(ref a.N msg) {
			EJ point = J.H(msg.B);
			state |= LG.C;
			capture = a.O.B;
			// On any part other than TG.D, the press scrolls once right away and starts the repeat
			// timer. A press on TG.D instead records drag_offset from the cursor and _me.BE.OB.
			if(hover != TG.D) {
				PaintPart(hover, DL.C);
				SendScroll(hover);
				CD.G(msg.A, new UIntPtr(SCROLL_TIMER), INITIAL_DELAY, IntPtr.Zero);
				return;
			}
			drag_offset = global::A.EJ.H(point, global::A.EJ.D(_me.BE.OB));
			CD.H(msg.A);
		}
		private void WndProc_LBUTTONUP(ref a.N msg) {
			state &= ~LG.C;
			capture = a.O.A;
			// Only a drag resets drag_offset to EJ.J, which is what stops later moves from
			// dragging.
			if(!drag_offset.I) {
				drag_offset = global::A.EJ.J;
				CD.F();
			}
			PaintPart(hover, DL.B);
		}
		private void WndProc_MOUSELEAVE(ref a.N msg) {
			state = LG.A;
			tracking = false;
			PaintPart(hover, DL.A);
			hover = TG.A;
		}

		public override object GJ {
			get {
				return renderer;
			}
			set {
				// The cast throws if value is not a UE. _me.GE is copied from the new renderer
				// before the base setter runs.
				renderer = (UE)value;
				_me.GE = renderer.KD;
				base.GJ = value;
			}
		}
		protected override void RJ(bool explicitDisposing) {
			// References are dropped only on an explicit dispose and only while KJ is false.
			if(explicitDisposing && !this.KJ) {
				renderer = null;
				_me = null;
			}
			base.RJ(explicitDisposing);
		}
		protected override void UJ(IntPtr target) {
			base.UJ(target);
			_me.GE = renderer.KD;
			_me.DD(J.Y(target));
		}

		private void PaintPart(TG part, DL process) {
			// The part is composed off-screen at the window's size and copied to a DC taken with
			// CD.F, which is handed back by CD.F afterwards. TG.D, TG.E and TG.F redraw DE, EE and
			// BE together over CE, and only the named part gets process. Any other part leaves
			// rect as DJ.K.
			IntPtr real_target = CD.F(this.OJ);
			DJ w = J.Y(this.OJ);
			QJ rend = renderer.IB(w.SB);
			DJ rect = global::A.DJ.K;
			switch(part) {
				case TG.B:
					rect = _me.ZD;
					renderer.ID(rend, rect, global::A.ZJ.A, process);
					break;
				case TG.C:
					rect = _me.AE;
					renderer.ID(rend, rect, global::A.ZJ.B, process);
					break;
				case TG.D:
					rect = _me.CE;
					renderer.ID(rend, _me.DE, global::A.ZJ.E, DL.A);
					renderer.ID(rend, _me.EE, global::A.ZJ.F, DL.A);
					renderer.ID(rend, _me.BE, global::A.ZJ.C, process);
					break;
				case TG.E:
				case TG.F:
					rect = _me.CE;
					renderer.ID(rend, _me.DE, global::A.ZJ.E, process);
					renderer.ID(rend, _me.EE, global::A.ZJ.F, process);
					renderer.ID(rend, _me.BE, global::A.ZJ.C, DL.A);
					break;
			}
			rend.XB(real_target, rect);
			CD.F(this.OJ, real_target);
		}
		private void SendScroll(TG part) {
			IntPtr parent = CD.zf(this.OJ);
			switch(part) {
				case TG.B: CD.B(parent, WM_VSCROLL, SB_LINEUP, this.OJ); break;
				case TG.C: CD.B(parent, WM_VSCROLL, SB_LINEDOWN, this.OJ); break;
				case TG.E: CD.B(parent, WM_VSCROLL, SB_PAGEUP, this.OJ); break;
				case TG.F: CD.B(parent, WM_VSCROLL, SB_PAGEDOWN, this.OJ); break;
				// The thumb position goes in the high word of wParam: with _me.YD = 10 the value
				// is 5 + 10 * 65536 = 655365. Parts not listed send nothing.
				case TG.D: CD.B(parent, WM_VSCROLL, SB_THUMBTRACK + _me.YD * 65536, this.OJ); break;
				default: return;
			}
		}

		private const int WM_SIZE = 5;
		private const int WM_SETFOCUS = 7;
		private const int WM_KILLFOCUS = 8;
		private const int WM_PAINT = 15;
		private const int WM_ERASEBKGND = 20;
		private const int SBM_SETSCROLLINFO = 233;
		private const int SBM_GETSCROLLINFO = 234;
		private const int WM_TIMER = 275;
		private const int WM_MOUSEMOVE = 512;
		private const int WM_LBUTTONDOWN = 513;
		private const int WM_LBUTTONUP = 514;
		private const int WM_LBUTTONDBLCLK = 515;
		private const int WM_MOUSELEAVE = 675;
		private const uint WM_VSCROLL = 277u;
		private const int SB_LINEUP = 0;
		private const int SB_LINEDOWN = 1;
		private const int SB_PAGEUP = 2;
		private const int SB_PAGEDOWN = 3;
		private const int SB_THUMBTRACK = 5;
		private const uint SIF_RANGE = 1u;
		private const uint SIF_PAGE = 2u;
		private const uint SIF_POS = 4u;
		private const uint SIF_TRACKPOS = 16u;
		private const uint TME_LEAVE = 2u;
		private const int MK_LBUTTON = 1;
		/// <summary>
		/// Timer id shared by WndProc_LBUTTONDOWN and WndProc_TIMER; the two delays are in
		/// milliseconds.
		/// </summary>
		private const uint SCROLL_TIMER = 6503;
		private const int INITIAL_DELAY = 250;
		private const int REPEAT_DELAY = 60;

		private bool has_focus;
		private bool tracking;
		/// <summary>
		/// Part under the cursor; it is also the part pressed, repeated and scrolled by the button
		/// and timer handlers.
		/// </summary>
		private TG hover;
		private a.O capture;
		private LG state;
		private EJ drag_offset;
		private UE renderer;
		private MN _me;
	}
}
