/*
 * Custom-draws a trackbar window through reflected NM_CUSTOMDRAW notifications and answers
 * reflected static colour requests with renderer.AC's handle. At the prepaint stage it asks for
 * per-item notices. At item prepaint it draws the channel and thumb with renderer and skips the
 * control's own drawing, leaving tic marks to the default. The trackbar style is cached in UJ and
 * picks orientation and thumb shape.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AquaSkin {
	internal sealed class DM : a {
		#region Constructors

		public DM(IntPtr target) : base(target) {

		}

		#endregion

		#region Skin and Rendering Operations

		public override void FJ() {
			// A redraw through ZJ happens only when CD.zb(OJ) is true.
			if(CD.zb(OJ)) ZJ();
		}

		#endregion

		#region Message Processors

		public override object GJ {
			get {
				return renderer;
			}
			set {
				renderer = (CB)value;
				base.GJ = value;
			}
		}
		protected override void QJ(ref a.N msg) {
			switch(msg.ac) {
				case WM_REFLECT_CTLCOLORSTATIC: WndProc_CTLCOLORSTATIC(ref msg); break;
				case WM_REFLECT_NOTIFY: WndProc_NOTIFY(ref msg); break;
				default: base.QJ(ref msg); break;
			}
		}
		private void WndProc_CTLCOLORSTATIC(ref a.N msg) {
			msg.D = renderer.AC.H;
		}
		private void WndProc_NOTIFY(ref a.N msg) {
			CD.TC header = (CD.TC)Marshal.PtrToStructure(msg.B, typeof(CD.TC));
			if(header.hc == NM_CUSTOMDRAW) {
				CD.UC iex = (CD.UC)Marshal.PtrToStructure(msg.B, typeof(CD.UC));
				if(iex.hd == CDDS_PREPAINT) {
					// Requesting item notifications makes the control send CDDS_ITEMPREPAINT for
					// each of its parts.
					msg.D = new IntPtr(CDRF_NOTIFYITEMDRAW);
					return;
				}
				if(iex.hd == CDDS_ITEMPREPAINT) {
					DJ state = J.Y(msg.A);
					QJ rend = renderer.IB(state.SB);
					// rend.Y and rend.Z bracket all item drawing on the DC in iex.he.
					rend.Y(iex.he);
					// The item spec is pointer-sized, so ToInt64 reads it the same way in 32-bit
					// and 64-bit processes.
					int item = (int)iex.B.ToInt64();
					if(item == TBCD_TICS) {
						msg.D = new IntPtr(CDRF_DODEFAULT);
					} else if(item == TBCD_CHANNEL) {
						// Drawing is skipped when iex.hf.A is zero, but the default drawing is
						// still suppressed.
						if(iex.hf.A != 0) {
							DJ bounds = J.M(iex.hf);
							IK orientation;
							if((style & TBS_VERT) == 0) {
								orientation = IK.A;
							} else orientation = IK.B;
							renderer.TC(rend, bounds, orientation, RL.A);
						}
						msg.D = new IntPtr(CDRF_SKIPDEFAULT);
					} else if(item == TBCD_THUMB) {
						if(iex.hf.A != 0) {
							DJ bounds = J.M(iex.hf);
							IK thumb;
							// Vertical styles check TBS_LEFT before TBS_BOTH; for example,
							// vertical with TBS_BOTH and without TBS_LEFT gives IK.F. Horizontal
							// styles check TBS_TOP before TBS_BOTH.
							if((style & TBS_VERT) != 0) {
								if((style & TBS_LEFT) != 0) {
									thumb = IK.G;
								} else if((style & TBS_BOTH) != 0) {
									thumb = IK.F;
								} else thumb = IK.H;
							} else if((style & TBS_TOP) != 0) {
								thumb = IK.E;
							} else if((style & TBS_BOTH) != 0) {
								thumb = IK.C;
							} else thumb = IK.D;
							// The style is re-read here rather than taken from the cached field,
							// so a disable after attach is seen. The order of checks is: disabled,
							// then selected, then focused, then normal.
							int current_style = J.D(msg.A, GWL_STYLE);
							SL im;
							if((current_style & WS_DISABLED) != 0) {
								im = SL.E;
							} else if((iex.hg & CDIS_SELECTED) != 0) {
								im = SL.C;
							} else if(CD.ze() == msg.A) {
								im = SL.D;
							} else im = SL.A;
							renderer.UC(rend, bounds, thumb, im);
						}
						msg.D = new IntPtr(CDRF_SKIPDEFAULT);
					}
					rend.Z(iex.he);
					return;
				}
				// Every other draw stage gets default handling.
				msg.D = new IntPtr(CDRF_DODEFAULT);
				return;
			}
			base.QJ(ref msg);
		}

		#endregion

		#region Destructors

		protected override void RJ(bool disposing) {
			if(disposing && !KJ)
				renderer = null;
			base.RJ(disposing);
		}

		#endregion

		protected override void UJ(IntPtr hwnd) {
			base.UJ(hwnd);
			// Cached once at attach; later style changes are not picked up here.
			style = J.D(hwnd, GWL_STYLE);
		}

		private const int WM_REFLECT_CTLCOLORSTATIC = 37176;
		private const int WM_REFLECT_NOTIFY = 37888;
		private const int NM_CUSTOMDRAW = -12;
		private const int CDDS_PREPAINT = 1;
		private const int CDDS_ITEMPREPAINT = 65537;
		private const int CDRF_DODEFAULT = 0;
		private const int CDRF_SKIPDEFAULT = 4;
		private const int CDRF_NOTIFYITEMDRAW = 32;
		private const int CDIS_SELECTED = 1;
		private const int TBCD_TICS = 1;
		private const int TBCD_THUMB = 2;
		private const int TBCD_CHANNEL = 3;
		private const int TBS_VERT = 2;
		private const int TBS_TOP = 4;
		private const int TBS_LEFT = 4;
		private const int TBS_BOTH = 8;
		private const int GWL_STYLE = -16;
		private const int WS_DISABLED = 134217728;

		private int style;
		private CB renderer;
	}
}
