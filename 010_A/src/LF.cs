/*
 * Skins a window given by its handle. Two messages are answered by setting DC colors from the
 * theme, chosen by the window's style bits. The styles read on attach set the frame width and the
 * frame drawn in SK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using A;
namespace A
{
	internal sealed class LF : DD
	{
		private QE theme;

		private int style;

		private int exStyle;

		public override object GJ
		{
			get
			{
				return theme;
			}
			set
			{
				theme = (QE)value;
				base.GJ = value;
			}
		}

		public LF(IntPtr handle)
			: base(handle, new LH())
		{
			
		}

		protected override void QJ(ref a.N m)
		{
			// Messages 37171 and 37176 never reach the base: m.C carries the DC and m.D receives
			// the reply.
			if (m.ac == 37171 || m.ac == 37176)
			{
				OnCtlColor(ref m);
			}
			else
			{
				base.QJ(ref m);
			}
		}

		private void OnCtlColor(ref a.N m)
		{
			int currentStyle = J.D(OJ, -16);
			IntPtr hdc = m.C;
			// Bit 0x8000000 is tested first, then 0x800, then the default applies. Each sets two
			// colors and returns a theme handle.
			if ((currentStyle & 0x8000000) != 0)
			{
				CD.Q(hdc, ((D)theme).JB(CH.R).Z);
				CD.P(hdc, theme.ZB.Z);
				m.D = theme.BC.H;
				return;
			}
			if ((currentStyle & 0x800) != 0)
			{
				CD.Q(hdc, theme.XB.Z);
				CD.P(hdc, theme.ZB.Z);
				m.D = theme.BC.H;
				return;
			}
			CD.Q(hdc, theme.XB.Z);
			CD.P(hdc, theme.YB.Z);
			m.D = theme.AC.H;
		}

		protected override void RJ(bool disposing)
		{
			if (disposing && !KJ)
			{
				theme = null;
			}
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			// Styles are cached only on attach, so later changes are not seen.
			style = J.D(handle, -16);
			exStyle = J.D(handle, -20);
			UK(TO);
			TO.DD(J.W(handle));
		}

		protected override void UK(KH frame)
		{
			base.UK(frame);
			// OD is theme.CC for either 0x20200 bit, 1 for 0x800000, otherwise 0.
			if ((exStyle & 0x20200) != 0)
			{
				frame.OD = theme.CC;
			}
			else if ((style & 0x800000) != 0)
			{
				frame.OD = 1;
			}
			else
			{
				frame.OD = 0;
			}
		}

		protected override void SK(QJ canvas, DJ bounds, IntPtr hdc)
		{
			if ((exStyle & 0x20200) != 0)
			{
				theme.VB(canvas, bounds, BL.A);
			}
			else if ((style & 0x800000) != 0)
			{
				canvas.JB(bounds, TI.O);
			}
			base.SK(canvas, bounds, hdc);
		}
	}
}
