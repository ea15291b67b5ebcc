/*
 * Fills a window with renderer.AC on both WM_PAINT and WM_ERASEBKGND, drawing directly on the
 * paint DC in one case and composing off-screen in the other. At attach, UJ sends
 * CCM_SETCOLORSCHEME with both colour fields taken from renderer.YB.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AquaSkin {
	internal sealed class FM : a {
		#region Constructors

		public FM(IntPtr target) : base(target) {}

		#endregion

		#region Message Processors

		protected override void QJ(ref a.N msg) {
			switch(msg.ac) {
				case WM_PAINT:	WndProc_PAINT(ref msg); break;
				case WM_ERASEBKGND: WndProc_ERASEBKGND(ref msg); break;
				default: base.QJ(ref msg); break;
			}
		}
		private void WndProc_PAINT(ref a.N msg) {
			CD.KC paint;
			IntPtr hdc = CD.A(msg.A, out paint);
			DJ rect = J.M(paint.fr);
			// The fill happens only when rect.J holds; CD.yq runs either way.
			if(rect.J) {
				DJ state = J.Y(msg.A);
				QJ rend = renderer.IB(state.SB);
				rend.Y(hdc);
				rend.NB(rect, renderer.AC);
				rend.Z(hdc);
			}
			CD.yq(msg.A, ref paint);
			msg.D = IntPtr.Zero;
	 	}
		private void WndProc_ERASEBKGND(ref a.N msg) {
			CD.WB clip;
			// The area comes from CD.D applied to the DC in wParam. It is composed off-screen and
			// copied to that DC, and the nonzero result marks the background as erased.
			CD.D(msg.C, out clip);
			DJ rect = J.M(clip);
			if(rect.J) {
				DJ state = J.Y(msg.A);
				QJ rend = renderer.IB(state.SB);
				rend.BB(rect);
				rend.NB(rect, renderer.AC);
				rend.XB(msg.C, rect);
			}
			msg.D = new IntPtr(1);
		}
		#endregion

		#region Destructor

		protected override void RJ(bool disposing) {
			if(disposing && !KJ) renderer = null;
			base.RJ(disposing);
		}

		#endregion

		#region Public Properties

		public override object GJ {
			get {
				return renderer;
			}
			set {
				renderer = (ZE)value;
				base.GJ = value;
			}
		}
		protected override void UJ(IntPtr hwnd) {
			base.UJ(hwnd);
			CD.XC fix; 
			fix = new CD.XC();
			// The struct's size field is set before the colours, since it goes out with the
			// message.
			fix.A = Marshal.SizeOf(typeof(CD.XC));
			TI c = renderer.YB;
			fix.B = c.Z;
			fix.C = renderer.YB.Z;
			CD.A(hwnd, CCM_SETCOLORSCHEME, 0, ref fix);
		}

		#endregion

		private const int WM_PAINT = 15;
		private const int WM_ERASEBKGND = 20;
		private const uint CCM_SETCOLORSCHEME = 8194u;

		private ZE renderer;
	}
}
