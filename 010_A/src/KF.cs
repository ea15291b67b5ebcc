/*
 * Draws a horizontal scroll bar itself and reproduces its behavior, answering paint, size, focus,
 * timer, mouse and scroll-info messages instead of the native control. XH (layout) holds the
 * range, position and part rectangles, and TE (theme) draws them. Mouse messages update hotPart,
 * pressedButtons and dragOffset. Presses and drags notify the parent with message 276
 * (WM_HSCROLL), and the repeat timer keeps stepping while the left button is held. UJ loads the
 * layout from the managed HScrollBar when the window is attached.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using A;
namespace A
{
	internal sealed class KF : L, K, IDisposable
	{
		private const int ScrollTimerId = 6503;

		private const int InitialRepeatDelay = 280;

		private const int RepeatInterval = 90;

		private const int LeftScrollCode = 6;

		private HScrollBar scrollBar;

		private TE theme;

		private XH layout;

		private TG hotPart;

		private MouseButtons pressedButtons;

		private LG mouseState;

		private EJ dragOffset;

		private int lastTrackValue;

		private bool hasFocus;

		private bool isTrackingLeave;

		public override object GJ
		{
			get
			{
				return theme;
			}
			set
			{
				// theme is set before base.GJ because the base setter may attach the window and
				// call UJ, which reads theme.JD. layout.GE is set again afterwards so that a theme
				// swap on an attached window also reaches the layout.
				theme = (TE)value;
				base.GJ = value;
				layout.GE = theme.JD;
			}
		}

		public KF(System.Windows.Forms.HScrollBar A)
			: base(A)
		{
			scrollBar = A;
			lastTrackValue = -1;
			layout = new XH();
		}

		protected override void QJ(ref System.Windows.Forms.Message m)
		{
			// With MJ set, focus and mouse messages (7, 8, 512–515) go to the base handler, which
			// hands them on to the control unchanged.
			if (MJ)
			{
				switch (m.Msg)
				{
				case 7:
				case 8:
				case 512:
				case 513:
				case 514:
				case 515:
					base.QJ(ref m);
					return;
				}
			}
			// 233 and 234 (SBM_SETSCROLLINFO, SBM_GETSCROLLINFO) are answered from the layout.
			// 515, a double click, is treated as a press, so quick clicks each scroll.
			switch (m.Msg)
			{
			case 5:
				OnSize(ref m);
				break;
			case 7:
				OnSetFocus(ref m);
				break;
			case 8:
				OnKillFocus(ref m);
				break;
			case 233:
				OnSetScrollInfo(ref m);
				break;
			case 15:
				OnPaint(ref m);
				break;
			case 234:
				OnGetScrollInfo(ref m);
				break;
			case 20:
				OnEraseBackground(ref m);
				break;
			case 792:
				OnPrintClient(ref m);
				break;
			case 275:
				OnTimer(ref m);
				break;
			case 512:
				OnMouseMove(ref m);
				break;
			case 675:
				OnMouseLeave(ref m);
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
			default:
				base.QJ(ref m);
				break;
			}
		}

		private void OnPaint(ref System.Windows.Forms.Message m)
		{
			// A WM_PAINT that carries a DC in wParam paints the whole window into that DC.
			// Otherwise a normal paint cycle runs.
			if (m.WParam != IntPtr.Zero)
			{
				PaintTo(m.WParam);
			}
			else
			{
				// When the application has Paint handlers, the control paints first and the skin
				// then paints over the clip rectangle.
				if (FM)
				{
					PL(ref m);
				}
				CD.KC paintStruct;
				IntPtr hdc = CD.A(m.HWnd, out paintStruct);
				DJ clipRect = J.M(paintStruct.fr);
				// The canvas is window-sized but clipped to the update rectangle, and only that
				// rectangle is copied to the DC.
				if (clipRect.J)
				{
					DJ bounds = J.Y(m.HWnd);
					QJ canvas = theme.IB(bounds.SB);
					canvas.BB(clipRect);
					DrawParts(canvas, bounds, clipRect);
					canvas.XB(hdc, clipRect);
				}
				CD.yq(m.HWnd, ref paintStruct);
				if (CM != null)
				{
					CM.G(clipRect);
				}
			}
			m.Result = IntPtr.Zero;
		}

		private void OnPrintClient(ref System.Windows.Forms.Message m)
		{
			IntPtr wParam = m.WParam;
			if (wParam != IntPtr.Zero)
			{
				PaintTo(wParam);
			}
			m.Result = IntPtr.Zero;
		}

		private void PaintTo(IntPtr hdc)
		{
			DJ bounds = J.Y(OJ);
			QJ canvas = theme.IB(bounds.SB);
			DrawParts(canvas, bounds, bounds);
			canvas.XB(hdc, bounds);
		}

		private void OnEraseBackground(ref System.Windows.Forms.Message m)
		{
			// A nonzero result reports the background as erased, so no separate erase runs before
			// OnPaint draws.
			m.Result = new IntPtr(1);
		}

		private void OnSetScrollInfo(ref System.Windows.Forms.Message m)
		{
			// Each field starts from the current layout value, so a field whose flag bit is clear
			// keeps its value. Example: flags 4 with D = 50 sets only the position to 50.
			JJ info = (JJ)System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, typeof(JJ));
			int minimum = layout.TD;
			int maximum = layout.UD;
			int position = layout.XD;
			int page = layout.WD;
			if ((info.B & 4) != 0)
			{
				position = info.D;
			}
			if ((info.B & 2) != 0)
			{
				page = info.C;
			}
			if ((info.B & 1) != 0)
			{
				minimum = info.ml;
				maximum = info.mm;
			}
			layout.QD(minimum, maximum, position, page);
			if (hotPart != TG.D)
			{
				RedrawPart(TG.D, DL.A);
			}
			// The reply is the layout's position after QD, not the requested one.
			m.Result = new IntPtr(layout.XD);
		}

		private void OnGetScrollInfo(ref System.Windows.Forms.Message m)
		{
			JJ info = (JJ)System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, typeof(JJ));
			// Only the track position (flag 0x10) is written. Other fields keep what the caller
			// put in them.
			if ((info.B & 0x10) != 0)
			{
				info.E = layout.YD;
			}
			System.Runtime.InteropServices.Marshal.StructureToPtr(info, m.LParam, false);
			m.Result = new IntPtr(1);
		}

		private void OnTimer(ref System.Windows.Forms.Message m)
		{
			int timerId = J.p(m.WParam);
			if (timerId == ScrollTimerId)
			{
				// Once the button is released, the timer is killed. Otherwise it is rearmed at 90
				// and the hot part steps again, so the first repeat follows the 280 set in
				// OnMouseDown.
				if ((pressedButtons & MouseButtons.Left) == 0)
				{
					CD.A(m.HWnd, new UIntPtr(6503u));
				}
				else
				{
					CD.G(m.HWnd, new UIntPtr(6503u), RepeatInterval, IntPtr.Zero);
					NotifyScroll(hotPart, false);
				}
			}
			else
			{
				base.QJ(ref m);
			}
		}

		private void OnSize(ref System.Windows.Forms.Message m)
		{
			base.QJ(ref m);
			System.Drawing.Size size = global::A.EJ.D(J.H(m.LParam));
			layout.DD(new DJ(size));
		}

		private void OnSetFocus(ref System.Windows.Forms.Message m)
		{
			base.QJ(ref m);
			// YJ only marks the window for painting, so hasFocus, set after it, is still seen by
			// the next paint.
			YJ();
			hasFocus = true;
		}

		private void OnKillFocus(ref System.Windows.Forms.Message m)
		{
			base.QJ(ref m);
			hasFocus = false;
			YJ();
		}

		private void OnMouseMove(ref System.Windows.Forms.Message m)
		{
			EJ point = J.H(m.LParam);
			TG part = layout.ED(point);
			// On the first move after a leave, bit 1 of wParam means the pointer came in with the
			// left button held, so it counts as pressed.
			if (mouseState == LG.A)
			{
				mouseState = LG.B;
				if ((J.p(m.WParam) & 1) != 0)
				{
					mouseState |= LG.C;
					pressedButtons = MouseButtons.Left;
				}
			}
			if (!isTrackingLeave)
			{
				// Leave tracking yields a single WM_MOUSELEAVE. OnMouseLeave clears the flag so
				// that it is requested again.
				VL(2u);
				isTrackingLeave = true;
			}
			if (pressedButtons == MouseButtons.None)
			{
				if (part != hotPart)
				{
					if (hotPart != TG.A)
					{
						RedrawPart(hotPart, DL.A);
					}
					hotPart = part;
					RedrawPart(hotPart, DL.B);
				}
			}
			else if (dragOffset.I || pressedButtons != MouseButtons.Left)
			{
				// While the button is held outside a drag, moving off every part stops the repeat
				// timer. It is not restarted on return.
				if (part == TG.A && pressedButtons == MouseButtons.Left)
				{
					CD.A(m.HWnd, new UIntPtr(6503u));
				}
			}
			else
			{
				// The thumb follows the pointer, combined with dragOffset the same way OnMouseDown
				// combined the press point with the thumb origin.
				layout.RD(global::A.EJ.H(point, global::A.EJ.D(dragOffset)));
				RedrawPart(TG.D, DL.C);
				int trackValue = layout.YD;
				// lastTrackValue starts at -1, so the first drag move notifies unless YD is -1.
				// After that, only changed positions are sent.
				if (trackValue != lastTrackValue)
				{
					lastTrackValue = trackValue;
					NotifyScroll(TG.D, false);
				}
			}
		}

		private void OnMouseDown(ref System.Windows.Forms.Message m)
		{
			EJ point = J.H(m.LParam);
			mouseState |= LG.C;
			pressedButtons = MouseButtons.Left;
			CD.H(m.HWnd);
			// The part acted on is hotPart from the last move, because no hit test happens here.
			// With TG.A, NotifyScroll sends nothing.
			if (hotPart != TG.D)
			{
				RedrawPart(hotPart, DL.C);
				NotifyScroll(hotPart, false);
				CD.G(m.HWnd, new UIntPtr(6503u), InitialRepeatDelay, IntPtr.Zero);
			}
			else
			{
				dragOffset = global::A.EJ.H(point, global::A.EJ.D(layout.BE.OB));
				NotifyScroll(hotPart, false);
			}
		}

		private void OnMouseUp(ref System.Windows.Forms.Message m)
		{
			mouseState &= ~LG.C;
			pressedButtons = MouseButtons.None;
			CD.F();
			// Ending a drag resets the offset, then sends the final thumb notification. Every
			// release then sends code 8.
			if (!dragOffset.I)
			{
				dragOffset = global::A.EJ.J;
				if (hotPart == TG.D)
				{
					NotifyScroll(hotPart, false);
				}
			}
			NotifyScroll(hotPart, true);
			RedrawPart(hotPart, DL.B);
		}

		private void OnMouseLeave(ref System.Windows.Forms.Message m)
		{
			base.QJ(ref m);
			mouseState = LG.A;
			isTrackingLeave = false;
			RedrawPart(hotPart, DL.A);
			hotPart = TG.A;
		}

		protected override void RJ(bool disposing)
		{
			if (disposing && !KJ)
			{
				theme = null;
				scrollBar = null;
				layout = null;
			}
			base.RJ(disposing);
		}

		private void DrawParts(QJ canvas, DJ bounds, DJ clipRect)
		{
			DL state = DL.A;
			// A disabled scroll bar draws every part in state D.
			if (!scrollBar.Enabled)
			{
				state = DL.D;
			}
			theme.ID(canvas, layout.ZD, global::A.ZJ.A, state);
			theme.ID(canvas, layout.AE, global::A.ZJ.B, state);
			theme.ID(canvas, layout.DE, global::A.ZJ.E, state);
			theme.ID(canvas, layout.EE, global::A.ZJ.F, state);
			theme.ID(canvas, layout.BE, global::A.ZJ.C, state);
			if (hasFocus && !layout.BE.I)
			{
				theme.PC(canvas, layout.BE);
			}
		}

		protected override void UJ(IntPtr handle)
		{
			// Attaching copies Minimum, Maximum, Value, LargeChange, the client rectangle and
			// focus from the managed control.
			base.UJ(handle);
			layout.GE = theme.JD;
			layout.QD(scrollBar.Minimum, scrollBar.Maximum, scrollBar.Value, scrollBar.LargeChange);
			layout.DD(DJ.H(scrollBar.ClientRectangle));
			hasFocus = scrollBar.Focused;
			YJ();
		}

		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			// Invalidating lets the control repaint itself once it has its window back.
			YJ();
		}

		private void RedrawPart(TG part, DL state)
		{
			// Paints one part at once outside WM_PAINT. The canvas is client-sized, but only r is
			// copied.
			IntPtr hdc = CD.F(scrollBar.Handle);
			QJ canvas = theme.IB(scrollBar.ClientRectangle.Size);
			DJ r = DJ.K;
			switch (part)
			{
			case TG.B:
				r = layout.ZD;
				theme.ID(canvas, r, global::A.ZJ.A, state);
				break;
			case TG.C:
				r = layout.AE;
				theme.ID(canvas, r, global::A.ZJ.B, state);
				break;
			case TG.D:
				// Both track halves are drawn in the normal state and the thumb in the given
				// state. r covers CE.
				r = layout.CE;
				theme.ID(canvas, layout.DE, global::A.ZJ.E, DL.A);
				theme.ID(canvas, layout.EE, global::A.ZJ.F, DL.A);
				theme.ID(canvas, layout.BE, global::A.ZJ.C, state);
				break;
			case TG.E:
			// Either page part lights both track halves. TG.A leaves r as DJ.K and draws nothing.
			case TG.F:
				r = layout.CE;
				theme.ID(canvas, layout.DE, global::A.ZJ.E, state);
				theme.ID(canvas, layout.EE, global::A.ZJ.F, state);
				theme.ID(canvas, layout.BE, global::A.ZJ.C, DL.A);
				break;
			}
			canvas.XB(hdc, r);
			CD.F(scrollBar.Handle, hdc);
		}

		private void NotifyScroll(TG part, bool isEnd)
		{
			if (isEnd)
			{
				CD.B(scrollBar.Parent.Handle, 276u, 8, scrollBar.Handle);
				return;
			}
			switch (part)
			{
			default:
				return;
			case TG.B:
				CD.B(scrollBar.Parent.Handle, 276u, 0, scrollBar.Handle);
				break;
			case TG.C:
				CD.B(scrollBar.Parent.Handle, 276u, 1, scrollBar.Handle);
				break;
			case TG.E:
				CD.B(scrollBar.Parent.Handle, 276u, 2, scrollBar.Handle);
				break;
			case TG.F:
				CD.B(scrollBar.Parent.Handle, 276u, 3, scrollBar.Handle);
				break;
			case TG.D:
				// The code goes in the low word and the position in the high word: YD 37 gives 4 +
				// 37 × 65536 = 2424836. Code 5 is sent while dragging, and 4 once dragOffset.I
				// holds.
				if (dragOffset.I)
				{
					CD.B(scrollBar.Parent.Handle, 276u, 4 + layout.YD * 65536, scrollBar.Handle);
				}
				else
				{
					CD.B(scrollBar.Parent.Handle, 276u, 5 + layout.YD * 65536, scrollBar.Handle);
				}
				break;
			}
		}
	}
}
