/*
 * Paints a check-box button window itself, taking over painting and background erasing. UJ caches
 * the text, style, focus and check state at attach. WM_SETTEXT, BM_SETCHECK, BM_SETSTATE, focus
 * and UI-state messages keep these values current, and a ZJ call repaints after text, check, press
 * and enable changes. Mouse move and leave keep a hover flag in layout and call YJ. WM_PAINT turns
 * layout and check_state into a GL image, then draws the box, the text beside it and, when
 * allowed, the focus cue.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Windows.Forms;

namespace AquaSkin {
	internal sealed class GM : a {
		#region Constructor

		public GM(IntPtr target) : base(target) {
			// Accelerators and the focus cue start hidden until a WM_UPDATEUISTATE clears them.
			hide_accelerators = true;
			hide_focus = true;
		}

		#endregion

		#region Message Procesors

		protected override void QJ(ref a.N msg) {
			switch(msg.ac) {
				case WM_SETFOCUS: WndProc_SETFOCUS(ref msg); break;
				case WM_KILLFOCUS: WndProc_KILLFOCUS(ref msg); break;
				case WM_ENABLE: WndProc_ENABLE(ref msg); break;
				case WM_SETTEXT: WndProc_SETTEXT(ref msg); break;
				case WM_PAINT: WndProc_PAINT(ref msg); break;
				case WM_ERASEBKGND: WndProc_ERASEBKGND(ref msg); break;
				case BM_SETCHECK: WndProc_SETCHECK(ref msg); break;
				case BM_SETSTATE: WndProc_SETSTATE(ref msg); break;
				case WM_UPDATEUISTATE: WndProc_UPDATEUISTATE(ref msg); break;
				case WM_MOUSEMOVE: WndProc_MOUSEMOVE(ref msg); break;
				case WM_MOUSELEAVE: WndProc_MOUSELEAVE(ref msg); break;
				default: base.QJ(ref msg); break;
			}
		}
		
		private void WndProc_PAINT(ref a.N msg) {
			CD.KC paint;
			IntPtr real_target = CD.A(msg.A, out paint);
			DJ rect = J.M(paint.fr);
			if(rect.J) {
				DJ state = J.Y(msg.A);
				QJ rend = renderer.IB(state.SB);
				rend.BB(rect);
				GL im;
				// The image is chosen in this order: CD.yx false gives GL.D, then pressed (LG.C),
				// then hover (LG.B), then GL.A. A check_state of 1 adds 4, so hover plus checked
				// is GL.B + 4; any other check value gets no offset.
				if(!CD.yx(msg.A)) {
					im = GL.D;
				} else if((layout & LG.C) != 0) {
					im = GL.C;
				} else if((layout & LG.B) != 0) {
					im = GL.B;
				} else im = GL.A;
				if(check_state == 1) im += 4;
				ZL(rend, state, rect);
				DJ text_bounds = state;
				uint format = DT_WORDBREAK | DT_NOCLIP;
				if(hide_accelerators) format |= DT_HIDEPREFIX;
				ContentAlignment align;
				// The text area starts beside the box, QC.Width + 4 pixels in from the edge; with
				// a width of 13 that is 17. BS_TOP, BS_BOTTOM or neither set the vertical
				// placement.
				if((style & BS_RIGHTBUTTON) == 0) {
					text_bounds.HB = text_bounds.HB +(renderer.QC.Width + 4);
					if((style & BS_TOP) != 0) {
						align = ContentAlignment.TopLeft;
					} else if((style & BS_BOTTOM) != 0) {
						format |= DT_BOTTOM;
						align = ContentAlignment.BottomLeft;
					} else {
						format |= DT_VCENTER;
						align = ContentAlignment.MiddleLeft;
					}
				} else {
					text_bounds.LB = text_bounds.LB -(renderer.QC.Width + 4);
					if((style & BS_TOP) != 0) {
						align = ContentAlignment.TopRight;
					} else if((style & BS_BOTTOM) != 0) {
						format |= DT_BOTTOM;
						align = ContentAlignment.BottomRight;
					} else {
						format |= DT_VCENTER;
						align = ContentAlignment.MiddleRight;
					}
					// Right alignment of the text applies only when the box is on the right.
					if((style & BS_RIGHT) != 0) {
						format |= DT_RIGHT;
					}
				}
				renderer.DD(rend, state, align, im);
				if(text != null)
					renderer.NC(rend, text, text_bounds, null, format, TI.N, im);
				// The focus cue needs both focus and a WM_UPDATEUISTATE that cleared
				// UISF_HIDEFOCUS.
				if(has_focus && !hide_focus) {
					renderer.PC(rend, text, text_bounds, null, format);
				}
				rend.XB(real_target, rect);
			}
			CD.yq(msg.A, ref paint);
			msg.D = IntPtr.Zero;
		}
		private void WndProc_ERASEBKGND(ref a.N msg) {
			msg.D = new IntPtr(1);
		}
		private void WndProc_SETTEXT(ref a.N msg) {
			// The new text is copied from lParam and repainted; base.QJ is not called, and the
			// message reports success.
			text = Marshal.PtrToStringAuto(msg.B);
			ZJ();
			msg.D = new IntPtr(1);
		}
		private void WndProc_UPDATEUISTATE(ref a.N msg) {
			int cmd = J.K(msg.C);
			int subcmd = J.L(msg.C);
			// UIS_SET hides and UIS_CLEAR shows each flagged cue; the message still reaches
			// base.QJ afterwards.
			if(cmd == UIS_SET) {
				if((subcmd & UISF_HIDEACCEL) != 0) {
					hide_accelerators = true;
				}
				if((subcmd & UISF_HIDEFOCUS) != 0) {
					hide_focus = true;
				}
			} else if(cmd == UIS_CLEAR) {
				if((subcmd & UISF_HIDEACCEL) != 0) {
					hide_accelerators = false;
				}
				if((subcmd & UISF_HIDEFOCUS) != 0) {
					hide_focus = false;
				}
			}
			base.QJ(ref msg);
		}

		private void WndProc_SETSTATE(ref a.N msg) {
			base.QJ(ref msg);
			// A wParam of 1 sets the pressed bit and any other value clears it, after the base
			// handler has run.
			if(J.p(msg.C) == 1) {
				layout |= LG.C;
			} else {
				layout &= ~LG.C;
			}
			ZJ();
		}	 	
		private void WndProc_SETCHECK(ref a.N msg) {
			base.QJ(ref msg);
			check_state = J.p(msg.C);
			ZJ();
		}
		private void WndProc_ENABLE(ref a.N msg) {
			base.QJ(ref msg);
			ZJ();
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
			base.QJ(ref msg);
			// Only the first move after a leave sets hover, plus pressed when the left button is
			// already down, and calls YJ once.
			if(layout == 0) {
				layout = LG.B;
				if((J.p(msg.C) & MK_LBUTTON) != 0) {
					layout |= LG.C;
				}
				YJ();
			}
			// The leave request is one-shot, so tracking keeps it from being re-registered until
			// WM_MOUSELEAVE clears it.
			if(!tracking) {
				CD.IC track;
				track = new CD.IC();
				// The size in bytes of TRACKMOUSEEVENT, which differs between 32-bit and 64-bit processes.
				track.A = (uint)Marshal.SizeOf(typeof(CD.IC));
				track.fp = msg.A; 
				track.B = TME_LEAVE;
				track.C = 0u;
				CD.A(ref track);
				tracking = true;
			}
	 	}
		private void WndProc_MOUSELEAVE(ref a.N msg) {
			layout = LG.A;
			tracking = false;
			YJ();
		}
		#endregion

		#region Destructor

		protected override void RJ(bool disposing) {
			if(disposing && !KJ) {
				text = null;
				renderer = null;
			}
			base.RJ(disposing);
		}

		#endregion

		#region Public Properties

		public override object GJ {
			get {
				return renderer;
			}
			set {
				renderer = (JE)value;
				base.GJ = value;
			}
		}
		protected override void UJ(IntPtr hwnd) {
			base.UJ(hwnd);
			text = J.Q(hwnd);
			style = J.D(hwnd, GWL_STYLE);
			// Focus at attach means the focused window is this one.
			has_focus = CD.ze() == this.OJ;
			// The check state is read from the window with BM_GETCHECK, so painting starts from
			// its current state.
			check_state = CD.A(hwnd, BM_GETCHECK, 0, 0);
		}

		#endregion

		private const int WM_SETFOCUS = 7;
		private const int WM_KILLFOCUS = 8;
		private const int WM_ENABLE = 10;
		private const int WM_SETTEXT = 12;
		private const int WM_PAINT = 15;
		private const int WM_ERASEBKGND = 20;
		private const int BM_SETCHECK = 241;
		private const int BM_SETSTATE = 243;
		private const int WM_UPDATEUISTATE = 296;
		private const int WM_MOUSEMOVE = 512;
		private const int WM_MOUSELEAVE = 675;
		private const uint BM_GETCHECK = 240u;
		private const int GWL_STYLE = -16;
		private const int UIS_SET = 1;
		private const int UIS_CLEAR = 2;
		private const int UISF_HIDEFOCUS = 1;
		private const int UISF_HIDEACCEL = 2;
		private const int MK_LBUTTON = 1;
		private const uint TME_LEAVE = 2u;
		private const int BS_RIGHTBUTTON = 32;
		private const int BS_RIGHT = 512;
		private const int BS_TOP = 1024;
		private const int BS_BOTTOM = 2048;
		private const uint DT_RIGHT = 2u;
		private const uint DT_VCENTER = 4u;
		private const uint DT_BOTTOM = 8u;
		private const uint DT_WORDBREAK = 16u;
		private const uint DT_NOCLIP = 256u;
		private const uint DT_HIDEPREFIX = 1048576u;

		private JE renderer;
		private LG layout;
		private string text;
		private int style;
		private int check_state;
		private bool hide_accelerators;
		private bool hide_focus;
		private bool has_focus;
		private bool tracking;
	}
}
