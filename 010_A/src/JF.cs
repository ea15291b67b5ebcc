/*
 * Skins a native two-part control: the window procedure (QJ) takes over painting, background
 * erase, frame measurement and mouse tracking, and passes everything else to the base. The attach
 * hook (UJ) picks a layout (TJ) from the window style, and a flag for whether the parent is a
 * DateTimePicker. Size, paint and mouse handlers share that layout, the hot part and the
 * mouse-state flags. Mouse moves update the hot part and state and request a repaint; OnPaint then
 * draws both parts from that state into an off-screen canvas.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using A;
namespace A
{
	internal sealed class JF : a
	{
		private E theme;

		private TJ layout;

		private WG hotPart;

		private LG mouseState;

		private bool isInDatePicker;

		private int style;

		private bool isTrackingLeave;

		public override object GJ
		{
			get
			{
				return theme;
			}
			set
			{
				// A value that is not an E throws InvalidCastException here, before the base sees
				// it.
				theme = (E)value;
				base.GJ = value;
			}
		}

		public JF(IntPtr handle)
			: base(handle)
		{
			
		}

		protected override void QJ(ref a.N m)
		{
			// While MJ is set, the mouse messages go to PL unchanged, so the state flags and the
			// hot part are not updated.
			if (MJ)
			{
				switch (m.ac)
				{
				case 512:
				case 513:
				case 514:
				case 515:
					PL(ref m);
					return;
				}
			}
			switch (m.ac)
			{
			case 133:
				OnNcPaint(ref m);
				break;
			case 20:
				OnEraseBackground(ref m);
				break;
			case 131:
				OnNcCalcSize(ref m);
				break;
			case 512:
				OnMouseMove(ref m);
				break;
			case 514:
				OnMouseUp(ref m);
				break;
			case 513:
				OnMouseDown(ref m);
				break;
			case 515:
				OnMouseDown(ref m);
				break;
			case 675:
				OnMouseLeave(ref m);
				break;
			case 15:
				OnPaint(ref m);
				break;
			case 14598:
				OnDeferredRedraw(ref m);
				break;
			default:
				base.QJ(ref m);
				break;
			}
		}

		private void OnNcCalcSize(ref a.N m)
		{
			CD.EC calcSize = default(CD.EC);
			// Only the first rectangle at the LPARAM is read and written back, so the base's
			// default handling computes the client area from the adjusted rectangle.
			calcSize.A = (CD.WB)System.Runtime.InteropServices.Marshal.PtrToStructure(m.B, typeof(CD.WB));
			if (!isInDatePicker)
			{
				// Outside a date picker, eq (the rectangle's left edge, as J.M reads it) moves 2
				// pixels right, which narrows the client area by 2.
				calcSize.A.eq += 2;
			}
			layout.DD(new DJ(calcSize.A.C, calcSize.A.D));
			System.Runtime.InteropServices.Marshal.StructureToPtr(calcSize.A, m.B, false);
			base.QJ(ref m);
		}

		private void OnPaint(ref a.N m)
		{
			CD.KC paintStruct;
			IntPtr hdc = CD.A(m.A, out paintStruct);
			DJ clipRect = J.M(paintStruct.fr);
			if (clipRect.J)
			{
				DJ bounds = J.Y(m.A);
				QJ canvas = theme.IB(bounds.SB);
				canvas.BB(clipRect);
				bool isEnabled = CD.yx(m.A);
				// Only the part under the mouse (hotPart) gets hotState. For example, with the
				// button held over part WG.C, JG is drawn UL.C and IG UL.A. When the window is
				// disabled, both parts are drawn UL.D.
				UL hotState = UL.A;
				UL normalState = UL.A;
				if (!isEnabled)
				{
					hotState = UL.D;
					normalState = UL.D;
				}
				else if ((mouseState & LG.C) != 0)
				{
					hotState = UL.C;
				}
				else if ((mouseState & LG.B) != 0)
				{
					hotState = UL.B;
				}
				if (isEnabled)
				{
					canvas.NB(bounds, theme.AC);
				}
				else
				{
					canvas.NB(bounds, theme.BC);
				}
				if (layout.KG == QG.A)
				{
					theme.WB(canvas, layout.IG, JK.A, (hotPart == WG.B) ? hotState : normalState);
					theme.WB(canvas, layout.JG, JK.B, (hotPart == WG.C) ? hotState : normalState);
				}
				else
				{
					theme.WB(canvas, layout.IG, JK.C, (hotPart == WG.B) ? hotState : normalState);
					theme.WB(canvas, layout.JG, JK.D, (hotPart == WG.C) ? hotState : normalState);
				}
				canvas.XB(hdc, clipRect);
			}
			CD.yq(m.A, ref paintStruct);
			m.D = IntPtr.Zero;
		}

		private void OnEraseBackground(ref a.N m)
		{
			// A nonzero result reports the background as erased, so no default erase runs; OnPaint
			// fills the whole bounds itself.
			m.D = new IntPtr(1);
		}

		private void OnNcPaint(ref a.N m)
		{
			IntPtr hdc = CD.A(m.A, IntPtr.Zero, 3u);
			DJ windowRect = J.V(m.A);
			DJ clientRect = J.X(m.A);
			clientRect.U(-windowRect.HB, -windowRect.JB);
			windowRect.U(-windowRect.HB, -windowRect.JB);
			CD.J(hdc, clientRect.IB, clientRect.KB, clientRect.LB, clientRect.MB);
			QJ canvas = theme.IB(windowRect.SB);
			canvas.Y(hdc);
			theme.VB(canvas, windowRect, TL.A);
			if (CD.yx(m.A))
			{
				canvas.NB(clientRect, theme.AC);
			}
			else
			{
				canvas.NB(clientRect, theme.BC);
			}
			canvas.Z(hdc);
			CD.zi(hdc, IntPtr.Zero);
			CD.F(m.A, hdc);
			m.D = IntPtr.Zero;
		}

		private void OnMouseMove(ref a.N m)
		{
			base.QJ(ref m);
			EJ point = J.H(m.B);
			WG part = layout.ED(point);
			if (part != hotPart)
			{
				hotPart = part;
				YJ();
			}
			if (mouseState == LG.A)
			{
				mouseState = LG.B;
				// Bit 1 of wParam marks the left button as down, so entering with the button held
				// starts in the pressed state.
				if ((J.p(m.C) & 1) != 0)
				{
					mouseState |= LG.C;
				}
			}
			// TrackMouseEvent takes a struct sized for the process with flag 2 (leave). It fires only once, so
			// OnMouseLeave clears the flag to re-arm it.
			if (!isTrackingLeave)
			{
				CD.IC trackEvent = default(CD.IC);
				trackEvent.A = (uint)System.Runtime.InteropServices.Marshal.SizeOf(typeof(CD.IC));
				trackEvent.fp = m.A;
				trackEvent.B = 2u;
				trackEvent.C = 0u;
				CD.A(ref trackEvent);
				isTrackingLeave = true;
			}
		}

		private void OnMouseDown(ref a.N m)
		{
			mouseState |= LG.C;
			base.QJ(ref m);
		}

		private void OnMouseUp(ref a.N m)
		{
			mouseState &= ~LG.C;
			base.QJ(ref m);
		}

		private void OnMouseLeave(ref a.N m)
		{
			// Clearing isTrackingLeave lets the next mouse move arm leave tracking again.
			mouseState = LG.A;
			isTrackingLeave = false;
			hotPart = WG.A;
			YJ();
		}

		private void OnDeferredRedraw(ref a.N m)
		{
			RM();
			m.D = IntPtr.Zero;
		}

		protected override void RJ(bool disposing)
		{
			if (disposing && !KJ)
			{
				theme = null;
				layout = null;
			}
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			IntPtr parentHandle = CD.zf(handle);
			Control control = Control.FromHandle(parentHandle);
			if (control != null && control is DateTimePicker)
			{
				isInDatePicker = true;
			}
			style = J.D(handle, -16);
			// Style bit 64 chooses between the two layouts (QG.A or QG.B), and OnPaint draws the
			// matching glyph pair.
			if ((style & 64) == 0)
			{
				layout = new TJ(QG.A);
			}
			else
			{
				layout = new TJ(QG.B);
			}
			if (CD.zb(handle))
			{
				RM();
			}
			else
			{
				// When CD.zb is false, the redraw is deferred: message 14598 comes back through QJ
				// to OnDeferredRedraw, which calls RM.
				CD.B(handle, 14598u, 0, 0u);
			}
		}

		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			if (CD.zb(handle))
			{
				RM();
			}
			else
			{
				YJ();
			}
		}
	}
}
