/*
 * Skins a WinForms TextBoxBase through the NB base and picks text colour, background colour and
 * brush for reflected edit and static colour requests. Each colour is resolved three ways: the
 * default Window or WindowText colour maps to renderer colours, a colour for which TI's FB holds
 * is mapped through JB and KB, and any other colour is used as is, with its brush cached by DQ.
 * When EQ is set, editable boxes get fixed error colours and EL keeps the scroll bar off. UK
 * chooses the border width and whether WM_PAINT draws a single border itself, and SK draws the
 * other borders.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace AquaSkin {
	internal sealed class EM : NB {
		public EM(TextBoxBase target) : base(target, new LH()) {
			this.target = target;
		}

		#region Message Processors

		protected override void QJ(ref Message msg) {
			// While MJ holds, these mouse messages go only to PL and skip both this class's
			// handlers and base.QJ.
			if(MJ) {
				switch(msg.Msg) {
					case WM_NCMOUSEMOVE:
					case WM_NCLBUTTONDOWN:
					case WM_NCLBUTTONUP:
					case WM_NCLBUTTONDBLCLK:
					case WM_NCRBUTTONDOWN:
					case WM_NCRBUTTONUP:
					case WM_MOUSEMOVE:
					case WM_LBUTTONUP: PL(ref msg); return;
					default: break;
				}
			}
			switch(msg.Msg) {
				case WM_REFLECT_CTLCOLOREDIT: WndProc_CTLCOLOREDIT(ref msg); break;
				case WM_REFLECT_CTLCOLORSTATIC: WndProc_CTLCOLORSTATIC(ref msg); break;
				case WM_PAINT: WndProc_PAINT(ref msg); break;
				default: base.QJ(ref msg); break;
			}
		}

		private void WndProc_PAINT(ref Message msg) {
			// PL paints first, so the self-drawn single border lands on top, on a DC taken from
			// CD.F.
			PL(ref msg);
			if(paint_single_border) {
				IntPtr real_target = CD.F(msg.HWnd);
				DJ state = global::A.J.Y(msg.HWnd);
				QJ rend = renderer.IB(state.SB);
				rend.Y(real_target);
				rend.JB(state, ((D)renderer).JB(CH.G));
				rend.Z(real_target);
			}
		}

		private void WndProc_CTLCOLORSTATIC(ref Message msg) {
			TI color_txt = new TI(target.ForeColor);
			TI color_bk = new TI(target.BackColor);
			IntPtr wparam = msg.WParam;

			// A disabled box sets only the background colour and brush, not the text colour. For
			// example, a BackColor of SystemColors.Window gives renderer.ZB and the brush
			// renderer.BC.
			if(!target.Enabled) {
				if(color_bk.GB == KnownColor.Window) {
					CD.P(wparam, renderer.ZB.Z);
					msg.Result = renderer.BC.H;
				} else if(color_bk.FB) {
					CD.P(wparam, ((D)renderer).JB(color_bk.GB).Z);
					msg.Result = ((D)renderer).KB(color_bk.GB).H;
				} else {
					CD.P(wparam, color_bk.Z);
					msg.Result = DQ(color_bk).H;
				}
				return;
			} 
			
			// A read-only box sets both text and background. An enabled, editable box falls
			// through with neither set.
			if(target.ReadOnly) {
				if(color_txt.GB == KnownColor.WindowText) {
					CD.Q(wparam, renderer.XB.Z);
				} else if(color_txt.FB) {
					CD.Q(wparam, ((D)renderer).JB(color_txt.GB).Z);
				} else CD.Q(wparam, color_txt.Z);

				if(color_bk.GB == KnownColor.Window) {
					CD.P(wparam, renderer.ZB.Z);
					msg.Result = renderer.BC.H;
				} else if(color_bk.FB) {
					CD.P(wparam, ((D)renderer).JB(color_bk.GB).Z);
					// A read-only box with a system background colour uses the mapped KB brush,
					// matching the background colour set above.
					msg.Result = ((D)renderer).KB(color_bk.GB).H;
				} else {
					CD.P(wparam, color_bk.Z);
					msg.Result = DQ(color_bk).H;
				}
			}
		}
		private void WndProc_CTLCOLOREDIT(ref Message msg) {
			IntPtr wparam = msg.WParam;
			TI color_txt = new TI(target.ForeColor);
			TI color_bk = new TI(target.BackColor);
			// EQ overrides every colour: a ZB background, CH.R text and the BC brush, whatever the
			// control's own colours are.
			if(bad_min == true) {
				CD.P(wparam, renderer.ZB.Z);
				CD.Q(wparam, ((D)renderer).JB(CH.R).Z);
				msg.Result = renderer.BC.H;
				return;
			} 
			if(color_txt.GB == KnownColor.WindowText) {
				CD.Q(wparam, renderer.XB.Z);
			} else if(color_txt.FB) {
				CD.Q(wparam, ((D)renderer).JB(color_txt.GB).Z);
			} else CD.Q(wparam, color_txt.Z);

			// An editable box on the default Window colour uses YB and AC, while the static paths
			// use ZB and BC, so editable and read-only boxes get different backgrounds.
			if(color_bk.GB == KnownColor.Window) {
				CD.P(wparam, renderer.YB.Z);
				msg.Result = renderer.AC.H;
			} else if(color_bk.FB) {
				CD.P(wparam, ((D)renderer).JB(color_bk.GB).Z);
				msg.Result = ((D)renderer).KB(color_bk.GB).H;
			} else {
				CD.P(wparam, color_bk.Z);
				msg.Result = DQ(color_bk).H;
			}
		}

		#endregion

		#region Destructors

		protected override void RJ(bool disposing) {
			if(disposing && !KJ) {
				// brush_bk is the only brush this class disposes; brushes returned by renderer are
				// left alone.
				if(brush_bk != null) brush_bk.Dispose();
				target = null;
				renderer = null;
				brush_bk = null;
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
				renderer = (QE)value;
				base.GJ = value;
			}
		}
		
		#endregion

		protected override void UJ(IntPtr hwnd) {
			base.UJ(hwnd);
			UL();
			DJ margins = UO.BE;
			// A scroll direction whose BE.I holds is turned off (IE = false) before YJ runs.
			if(margins.I) UO.IE = false;
			if(VO.BE.I) VO.IE = false;
			YJ();
		}
		protected override void VJ(IntPtr hwnd) {
			base.VJ(hwnd);
			// The WS_VSCROLL and WS_HSCROLL bits are restored when HE says the window had them, as
			// UK records from its style.
			if(UO.HE || VO.HE) {
				int wnd_ex = global::A.J.D(OJ, GWL_STYLE);
				if(UO.HE)  wnd_ex |= WS_VSCROLL;
				if(VO.HE)   wnd_ex |= WS_HSCROLL;
				global::A.J.G(OJ, GWL_STYLE, wnd_ex);
			}
			UL();
			YJ();
		}

		internal bool EQ {
			get {
				return bad_min;
			}
			set {
				// Setting the flag does not repaint or recompute scrolling.
				bad_min = value;
			}
		}

		protected override void EL(MH geometry_info) {
			// A scroll bar shows only when the box is enabled, VD is in 1..UD and TD differs from
			// UD. For example, TD = 0, UD = 100 and VD = 20 gives true, while VD = 0 gives false.
			// TL is called only when IE changes, or whenever EQ is set.
			bool have_scroll = target.Enabled &&(geometry_info.VD > 0 && geometry_info.VD <= geometry_info.UD && geometry_info.TD != geometry_info.UD);
			if(bad_min) {
				geometry_info.IE = false;
				TL();
				return;
			} else if(have_scroll != geometry_info.IE) {
				geometry_info.IE = have_scroll;
				TL();
			}
		}
		protected override void UK(KH settings) {
			base.UK(settings);
			int wnd_ex = global::A.J.D(OJ, GWL_STYLE);
			// Records the window's own scroll bar bits so VJ can put them back.
			settings.JD.HE = !((wnd_ex & WS_VSCROLL) == 0);
			settings.HD.HE = !((wnd_ex & WS_HSCROLL) == 0);

			paint_single_border = false;
			// Fixed3D uses renderer.CC as its width. FixedSingle with WS_BORDER uses 1.
			// FixedSingle without WS_BORDER uses 0 and has WM_PAINT draw the line. Any other style
			// uses 0.
			if(target.BorderStyle == BorderStyle.Fixed3D) {
				settings.OD = renderer.CC;
			} else if(target.BorderStyle == BorderStyle.FixedSingle) {
				if((wnd_ex & WS_BORDER) != 0) {
					settings.OD = 1;
				} else {
					settings.OD = 0;
					paint_single_border = true;
				}
			} else settings.OD = 0;

		}
		protected override void SK(QJ features, DJ bounds, IntPtr hdc) {
			if(target.BorderStyle == BorderStyle.Fixed3D) {
				renderer.VB(features, bounds, global::A.BL.A);
			} else if(target.BorderStyle == BorderStyle.FixedSingle && !paint_single_border)
				features.JB(bounds, ((D)renderer).JB(CH.G));
			base.SK(features, bounds, hdc);
		}

		public GJ DQ(TI color) {
			// Returns null when color.X holds. One brush is cached and rebuilt, after disposing
			// the old one, only when TI.U compares the colour with brush_bk.G. The brush stays
			// owned here, so callers must not dispose it.
			if(color.X) return null;
			if(brush_bk == null) {
				brush_bk = new GJ(color);
			} else if(TI.U(color, brush_bk.G)) {
				brush_bk.Dispose();
				brush_bk = new GJ(color);
			}
			return brush_bk;
		}

		private const int WM_PAINT = 15;
		private const int WM_NCMOUSEMOVE = 160;
		private const int WM_NCLBUTTONDOWN = 161;
		private const int WM_NCLBUTTONUP = 162;
		private const int WM_NCLBUTTONDBLCLK = 163;
		private const int WM_NCRBUTTONDOWN = 164;
		private const int WM_NCRBUTTONUP = 165;
		private const int WM_MOUSEMOVE = 512;
		private const int WM_LBUTTONUP = 514;
		private const int WM_REFLECT_CTLCOLOREDIT = 37171;
		private const int WM_REFLECT_CTLCOLORSTATIC = 37176;
		private const int GWL_STYLE = -16;
		private const int WS_VSCROLL = 2097152;
		private const int WS_HSCROLL = 1048576;
		private const int WS_BORDER = 8388608;

		private bool paint_single_border;
		private bool bad_min;
		private TextBoxBase target;
		private QE renderer;
		private GJ brush_bk;
	}
}
