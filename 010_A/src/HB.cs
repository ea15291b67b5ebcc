/*
 * Paints skinned arrow parts over a native control found by its handle. QJ sends paint, size,
 * mouse-move and left-button messages to their handlers and passes all others to the base. WmSize
 * feeds the new size into the EO layout, which supplies the two arrow rectangles and a hit test.
 * WmMouseMove stores which part is under the cursor, and the button handlers repaint only that
 * part, pressed or normal. Each handler lets the base process the message before its own work,
 * except the size handler, which does so after.
 */
using System;
using System.Windows.Forms;

namespace A
{
	internal sealed class HB : a
	{
		private const int ArrowInflate = 7;

		private CF skin;
		private EO layout;
		private LG state;
		private WG hoverPart;

		public HB(IntPtr handle) : base(handle)
		{
			this.layout = new EO();
		}

		protected override void QJ(ref N m)
		{
			switch (m.ac)
			{
				case 15:
					WmPaint(ref m);
					return;
				case 5:
					this.WmSize(ref m);
					return;
				case 512:
					this.WmMouseMove(ref m);
					return;
				case 514:
					this.WmLeftButtonUp(ref m);
					return;
				case 513:
					this.WmLeftButtonDown(ref m);
					return;
				// Handled as a second button-down, so a quick second click also draws the pressed
				// arrow.
				case 515:
					this.WmLeftButtonDown(ref m);
					return;
				default:
					base.QJ(ref m);
					return;
			}
		}

		private void WmPaint(ref N m)
		{
			// Default painting runs first, and the arrows are then drawn over its output.
			base.QJ(ref m);
			QJ buffer = this.skin.IB(this.layout.GD.SB);
			this.DrawArrows(buffer);
		}

		private void WmSize(ref N m)
		{
			if (J.p(m.C) == 0)
			{
				EJ size = J.H(m.B);
				// A zero in either dimension leaves the previous layout in place.
				if ((size.N > 0) && (size.O > 0))
				{
					// RG is a fraction of the second size value: for 100 it is (int)17.4 - 2 = 15.
					this.layout.RG = (int) (size.O * 0.174f) - 2;
					this.layout.DD(new DJ(size));
				}
			}
			base.QJ(ref m);
		}

		private void WmMouseMove(ref N m)
		{
			base.QJ(ref m);
			EJ point = J.H(m.B);
			// When the hit test gives WG.A, no arrow is under the cursor and the button handlers
			// draw nothing.
			this.hoverPart = this.layout.ED(point);
		}

		private void WmLeftButtonDown(ref N m)
		{
			base.QJ(ref m);
			this.state |= LG.C;
			if (this.hoverPart != WG.A)
			{
				this.DrawArrow(this.hoverPart, UL.C);
			}
		}

		private void WmLeftButtonUp(ref N m)
		{
			base.QJ(ref m);
			this.state &= ~LG.C;
			if (this.hoverPart != WG.A)
			{
				this.DrawArrow(this.hoverPart, UL.A);
			}
		}
		
		public override Object GJ {
			get { return this.skin; }
			set
			{
				this.skin = (CF) value;
				base.GJ = value;
			}
		}

		protected override void RJ(Boolean disposing)
		{
			if (disposing && !this.KJ) {
				this.layout = null;
				this.skin = null;
			}
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			var vh = VH.T;
		}

		private void DrawArrows(QJ buffer)
		{
			IntPtr hdc = CD.F(this.OJ);
			DJ rectangle = this.layout.OG;
			DJ arrowRect = this.layout.OG;
			// The fill and the copy to the screen use the rectangle after P(7), while the arrow
			// itself is drawn in the unchanged layout rectangle.
			rectangle.P(7);
			buffer.NB(rectangle, this.skin.AC);
			this.skin.CF(buffer, arrowRect, UL.A);
			buffer.XB(hdc, rectangle);
			rectangle = this.layout.QG;
			arrowRect = this.layout.QG;
			rectangle.P(7);
			buffer.NB(rectangle, this.skin.AC);
			this.skin.BF(buffer, arrowRect, UL.A);
			buffer.XB(hdc, rectangle);
			// The two-argument CD.F hands back the device context taken at the start.
			CD.F(this.OJ, hdc);
		}

		private void DrawArrow(WG part, UL arrowState)
		{
			IntPtr hdc = CD.F(this.OJ);
			QJ userPaintBuffer = this.skin.IB(this.layout.GD.SB);
			DJ rectangle;
			// WG.C selects the OG rectangle and CF drawing; any other part uses QG and BF.
			if (part == WG.C)
			{
				rectangle = this.layout.OG;
			}
			else
			{
				rectangle = this.layout.QG;
			}
			rectangle.P(7);
			userPaintBuffer.NB(rectangle, this.skin.AC);
			if (part == WG.C)
			{
				this.skin.CF(userPaintBuffer, this.layout.OG, arrowState);
			}
			else
			{
				this.skin.BF(userPaintBuffer, this.layout.QG, arrowState);
			}
			userPaintBuffer.XB(hdc, rectangle);
			CD.F(this.OJ, hdc);
		}
	}
}
