using System;
using System.Drawing;
using System.Windows.Forms;
using A;
namespace A
{
	/// <summary>
	/// Up-down (spin) button skin. It paints both arrows itself and tracks hover and press state
	/// from raw mouse messages.
	/// </summary>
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
				theme = (E)value;
				base.GJ = value;
			}
		}

		public JF(IntPtr handle)
			: base(handle)
		{
			
		}

		/// <summary>
		/// While MJ is set, mouse messages bypass the hover/press tracking below and go to PL
		/// instead.
		/// </summary>
		protected override void QJ(ref a.N m)
		{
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
			// WM_NCPAINT, WM_ERASEBKGND, WM_NCCALCSIZE, mouse move/up/down/double-click,
			// WM_MOUSELEAVE, WM_PAINT, then the private redraw message posted from UJ.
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
			// A double-click is treated as a second press, so rapid clicks still show the pressed
			// state.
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
			if (m.C != System.IntPtr.Zero) calcSize = (CD.EC)System.Runtime.InteropServices.Marshal.PtrToStructure(m.B, typeof(CD.EC));
			else calcSize.A = (CD.WB)System.Runtime.InteropServices.Marshal.PtrToStructure(m.B, typeof(CD.WB));
			// Outside a DateTimePicker the client area grows by 2 on one edge. The layout is then
			// sized from the adjusted rectangle, so the arrows fill the space the themed frame
			// leaves.
			if (!isInDatePicker)
			{
				calcSize.A.eq += 2;
			}
			layout.DD(new DJ(calcSize.A.C, calcSize.A.D));
			// The change must be written back before default processing, or Windows keeps the
			// unadjusted rectangle.
			if (m.C != System.IntPtr.Zero) System.Runtime.InteropServices.Marshal.StructureToPtr(calcSize, m.B, false);
			else System.Runtime.InteropServices.Marshal.StructureToPtr(calcSize.A, m.B, false);
			base.QJ(ref m);
		}

		private void OnPaint(ref a.N m)
		{
			CD.KC paintStruct;
			IntPtr hdc = CD.A(m.A, out paintStruct);
			DJ clipRect = J.M(paintStruct.fr);
			// An empty clip rectangle skips drawing, but EndPaint below must still run to validate
			// the region.
			if (clipRect.J)
			{
				DJ bounds = J.Y(m.A);
				QJ canvas = theme.IB(bounds.SB);
				canvas.BB(clipRect);
				bool isEnabled = CD.yx(m.A);
				UL hotState = UL.A;
				UL normalState = UL.A;
				// A disabled control draws both arrows disabled. Otherwise only the arrow under
				// the mouse (hotPart) gets the pressed or hover state.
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
				// QG.A is the vertical layout chosen in UJ, using up/down glyphs. The other layout
				// uses the horizontal glyph pair.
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
			// Returning 1 claims the background as erased, which prevents flicker. OnPaint fills
			// the whole client area anyway.
			m.D = new IntPtr(1);
		}

		private void OnNcPaint(ref a.N m)
		{
			// Flags 3 request a window DC from the cache, so the non-client frame can be drawn.
			IntPtr hdc = CD.A(m.A, IntPtr.Zero, 3u);
			DJ windowRect = J.V(m.A);
			DJ clientRect = J.X(m.A);
			// Both rectangles are shifted into window-relative coordinates so they share the
			// window DC's origin.
			clientRect.U(-windowRect.HB, -windowRect.JB);
			windowRect.U(-windowRect.HB, -windowRect.JB);
			// The client area is clipped out, so the frame paint cannot overdraw the arrows.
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
			// Clipping is reset before the DC is released, because the DC comes from the shared
			// cache.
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
			// The first move after a leave re-derives the press state from the button flags (bit 1
			// is the left button). This covers entering with the button already held.
			if (mouseState == LG.A)
			{
				mouseState = LG.B;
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
			// Only a DateTimePicker parent suppresses the client-area adjustment in OnNcCalcSize.
			IntPtr parentHandle = CD.zf(handle);
			Control control = Control.FromHandle(parentHandle);
			if (control != null && control is DateTimePicker)
			{
				isInDatePicker = true;
			}
			style = J.D(handle, -16);
			// Style bit 64 marks a horizontal up-down. Without it the arrows stack vertically.
			if ((style & 64) == 0)
			{
				layout = new TJ(QG.A);
			}
			else
			{
				layout = new TJ(QG.B);
			}
			// When CD.zb reports true the redraw happens now. Otherwise it is deferred by posting
			// message 14598 to the window itself.
			if (CD.zb(handle))
			{
				RM();
			}
			else
			{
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
	/// <summary>
	/// Horizontal scroll bar skin. It keeps its own range, position and thumb layout, synthesises
	/// WM_HSCROLL notifications to the parent, and handles auto-repeat with a timer.
	/// </summary>
	internal sealed class KF : L, K, IDisposable
	{
		private const int ScrollTimerId = 6503;

		/// <summary>
		/// Auto-repeat timing in milliseconds: one 280 ms wait after the press, then a scroll every
		/// 90 ms while the left button stays down.
		/// </summary>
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
			// While MJ is set, focus and mouse messages skip skin handling and go straight to the
			// base class.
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
			// 233 and 234 are SBM_SETSCROLLINFO and SBM_GETSCROLLINFO. They are answered from the
			// layout, so the control's own state is never consulted.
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
			// A non-zero wParam on WM_PAINT supplies a DC to draw into, so the BeginPaint path is
			// skipped.
			if (m.WParam != IntPtr.Zero)
			{
				PaintTo(m.WParam);
			}
			else
			{
				if (FM)
				{
					PL(ref m);
				}
				CD.KC paintStruct;
				IntPtr hdc = CD.A(m.HWnd, out paintStruct);
				DJ clipRect = J.M(paintStruct.fr);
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
			m.Result = new IntPtr(1);
		}

		private void OnSetScrollInfo(ref System.Windows.Forms.Message m)
		{
			JJ info = (JJ)System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, typeof(JJ));
			int minimum = layout.TD;
			int maximum = layout.UD;
			int position = layout.XD;
			int page = layout.WD;
			// SCROLLINFO mask bits: 4 is position, 2 is page, 1 is range. Fields absent from the
			// mask keep their current layout values.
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
			// The reply is the position after QD has applied it, not the requested value.
			layout.QD(minimum, maximum, position, page);
			// The thumb is redrawn only when it is not the hovered part, since a hovered thumb's
			// state is managed by mouse handling.
			if (hotPart != TG.D)
			{
				RedrawPart(TG.D, DL.A);
			}
			m.Result = new IntPtr(layout.XD);
		}

		private void OnGetScrollInfo(ref System.Windows.Forms.Message m)
		{
			JJ info = (JJ)System.Runtime.InteropServices.Marshal.PtrToStructure(m.LParam, typeof(JJ));
			// Mask 0x10 asks for the tracking position during a drag. All other fields go back
			// unchanged.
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
				// A released button stops the repeat timer. Otherwise the timer is re-armed at the
				// shorter interval and another step is sent for the hovered part.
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
				VL(2u);
				isTrackingLeave = true;
			}
			// With no button down, only hover changes. The old part is repainted normal before the
			// new one is painted hot.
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
				if (part == TG.A && pressedButtons == MouseButtons.Left)
				{
					CD.A(m.HWnd, new UIntPtr(6503u));
				}
			}
			else
			{
				// The thumb follows the cursor minus the grab offset recorded on mouse down, so it
				// does not jump to the pointer.
				layout.RD(global::A.EJ.H(point, global::A.EJ.D(dragOffset)));
				RedrawPart(TG.D, DL.C);
				int trackValue = layout.YD;
				// THUMBTRACK is sent only when the track value actually changes, which avoids
				// flooding the parent on small moves.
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
			// The mouse is captured so that drags and the matching button-up arrive even outside
			// the bar.
			CD.H(m.HWnd);
			if (hotPart != TG.D)
			{
				RedrawPart(hotPart, DL.C);
				NotifyScroll(hotPart, false);
				CD.G(m.HWnd, new UIntPtr(6503u), InitialRepeatDelay, IntPtr.Zero);
			}
			else
			{
				// The offset is the distance from the thumb's origin to the press point, for
				// example a press at 40 with the thumb at 30 gives 10.
				dragOffset = global::A.EJ.H(point, global::A.EJ.D(layout.BE.OB));
				NotifyScroll(hotPart, false);
			}
		}

		private void OnMouseUp(ref System.Windows.Forms.Message m)
		{
			mouseState &= ~LG.C;
			pressedButtons = MouseButtons.None;
			CD.F();
			// Ending a drag clears the offset and, for the thumb, sends the final THUMBPOSITION
			// before ENDSCROLL.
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
			// One state for every part: disabled or normal. Hover and press are only painted
			// through RedrawPart.
			if (!scrollBar.Enabled)
			{
				state = DL.D;
			}
			theme.ID(canvas, layout.ZD, global::A.ZJ.A, state);
			theme.ID(canvas, layout.AE, global::A.ZJ.B, state);
			theme.ID(canvas, layout.DE, global::A.ZJ.E, state);
			theme.ID(canvas, layout.EE, global::A.ZJ.F, state);
			theme.ID(canvas, layout.BE, global::A.ZJ.C, state);
			// The focus cue is drawn only when the thumb rectangle is not empty.
			if (hasFocus && !layout.BE.I)
			{
				theme.PC(canvas, layout.BE);
			}
		}

		protected override void UJ(IntPtr handle)
		{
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
			YJ();
		}

		/// <summary>
		/// Repaints only the band of the given part, straight to the window DC. Thumb and track
		/// share the channel rectangle, so both are drawn with one state each.
		/// </summary>
		private void RedrawPart(TG part, DL state)
		{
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
				r = layout.CE;
				theme.ID(canvas, layout.DE, global::A.ZJ.E, DL.A);
				theme.ID(canvas, layout.EE, global::A.ZJ.F, DL.A);
				theme.ID(canvas, layout.BE, global::A.ZJ.C, state);
				break;
			case TG.E:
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

		/// <summary>
		/// WM_HSCROLL (276) codes: 0/1 line, 2/3 page, 4 thumb position, 5 thumb track, 8 end
		/// scroll. For thumb codes the position goes in the high word, for example 37 gives 5 + 37
		/// × 65536.
		/// </summary>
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
	/// <summary>
	/// Edit box skin: themed text and background colours and a border width chosen from the window
	/// styles.
	/// </summary>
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
			// WS_DISABLED and ES_READONLY (0x800) get the disabled background brush. Only the
			// disabled case also uses a distinct text colour.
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
			style = J.D(handle, -16);
			exStyle = J.D(handle, -20);
			UK(TO);
			TO.DD(J.W(handle));
		}

		protected override void UK(KH frame)
		{
			base.UK(frame);
			// A client or static edge (0x20200) takes the theme's border width. WS_BORDER takes 1,
			// and no border takes 0.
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
	/// <summary>
	/// DataGrid skin. System colours are swapped for theme colours and restored when skinning ends.
	/// </summary>
	internal sealed class MF : L, S
	{
		private System.Windows.Forms.DataGrid grid;

		private EF theme;

		private System.Drawing.Color[] originalColors;

		public override object GJ
		{
			get
			{
				return theme;
			}
			set
			{
				theme = (EF)value;
				base.GJ = value;
			}
		}

		public override bool LJ
		{
			get
			{
				return true;
			}
		}

		public MF(System.Windows.Forms.DataGrid A)
			: base(A)
		{
			grid = A;
			// The 14 entries map by index to the property list below. Apply and restore both rely
			// on this order.
			originalColors = new System.Drawing.Color[14];
			originalColors[0] = grid.AlternatingBackColor;
			originalColors[1] = grid.BackColor;
			originalColors[2] = grid.BackgroundColor;
			originalColors[3] = grid.CaptionBackColor;
			originalColors[4] = grid.CaptionForeColor;
			originalColors[5] = grid.ForeColor;
			originalColors[6] = grid.GridLineColor;
			originalColors[7] = grid.HeaderBackColor;
			originalColors[8] = grid.HeaderForeColor;
			originalColors[9] = grid.LinkColor;
			originalColors[10] = grid.ParentRowsBackColor;
			originalColors[11] = grid.ParentRowsForeColor;
			originalColors[12] = grid.SelectionBackColor;
			originalColors[13] = grid.SelectionForeColor;
		}

		protected override void QJ(ref System.Windows.Forms.Message m)
		{
			int msg = m.Msg;
			if (msg == 15)
			{
				OnPaint(ref m);
			}
			else
			{
				PL(ref m);
			}
		}

		private void OnPaint(ref System.Windows.Forms.Message m)
		{
			// When QB is set, painting runs under the theme's colour override; the previous
			// setting is restored even if painting throws.
			if (!theme.QB)
			{
				PL(ref m);
				return;
			}
			AI previous = AI.A;
			try
			{
				previous = MI.Z(AI.CB, true);
				PL(ref m);
			}
			finally
			{
				MI.AB(previous);
			}
		}

		public override void FJ()
		{
			base.FJ();
			if (HJ)
			{
				ApplyThemeColors();
			}
		}

		void S.BK()
		{
			ApplyThemeColors();
		}

		void S.CK()
		{
			RestoreColors();
		}

		protected override void RJ(bool disposing)
		{
			if (disposing && !KJ)
			{
				grid = null;
				theme = null;
				originalColors = null;
			}
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			MI.X(this);
			ApplyThemeColors();
			grid.Invalidate(true);
		}

		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			MI.Y(this);
			RestoreColors();
			grid.Invalidate(true);
		}

		private void ApplyThemeColors()
		{
			// Both apply and restore do nothing when TB is false, so colours are never changed in
			// one direction only.
			if (!theme.TB)
			{
				return;
			}
			try
			{
				// Only colours that were originally system colours are replaced, so colours the
				// user set explicitly are kept.
				if (originalColors[0].IsSystemColor)
				{
					grid.AlternatingBackColor = ((D)theme).JB(originalColors[0].ToKnownColor()).V();
				}
				if (originalColors[1].IsSystemColor)
				{
					grid.BackColor = ((D)theme).JB(originalColors[1].ToKnownColor()).V();
				}
				if (originalColors[2].IsSystemColor)
				{
					grid.BackgroundColor = ((D)theme).JB(originalColors[2].ToKnownColor()).V();
				}
				if (originalColors[3].IsSystemColor)
				{
					grid.CaptionBackColor = ((D)theme).JB(originalColors[3].ToKnownColor()).V();
				}
				if (originalColors[4].IsSystemColor)
				{
					grid.CaptionForeColor = ((D)theme).JB(originalColors[4].ToKnownColor()).V();
				}
				if (originalColors[5].IsSystemColor)
				{
					grid.ForeColor = ((D)theme).JB(originalColors[5].ToKnownColor()).V();
				}
				if (originalColors[6].IsSystemColor)
				{
					grid.GridLineColor = ((D)theme).JB(originalColors[6].ToKnownColor()).V();
				}
				if (originalColors[7].IsSystemColor)
				{
					grid.HeaderBackColor = ((D)theme).JB(originalColors[7].ToKnownColor()).V();
				}
				if (originalColors[8].IsSystemColor)
				{
					grid.HeaderForeColor = ((D)theme).JB(originalColors[8].ToKnownColor()).V();
				}
				if (originalColors[9].IsSystemColor)
				{
					grid.LinkColor = ((D)theme).JB(originalColors[9].ToKnownColor()).V();
				}
				if (originalColors[10].IsSystemColor)
				{
					grid.ParentRowsBackColor = ((D)theme).JB(originalColors[10].ToKnownColor()).V();
				}
				if (originalColors[11].IsSystemColor)
				{
					grid.ParentRowsForeColor = ((D)theme).JB(originalColors[11].ToKnownColor()).V();
				}
				// The selection colours are fixed to Highlight and HighlightText instead of the
				// stored known colour.
				if (originalColors[12].IsSystemColor)
				{
					grid.SelectionBackColor = ((D)theme).JB(KnownColor.Highlight).V();
				}
				if (originalColors[13].IsSystemColor)
				{
					grid.SelectionForeColor = ((D)theme).JB(KnownColor.HighlightText).V();
				}
			}
			catch
			{
			}
		}

		private void RestoreColors()
		{
			if (!theme.TB)
			{
				return;
			}
			try
			{
				grid.AlternatingBackColor = originalColors[0];
				grid.BackColor = originalColors[1];
				grid.BackgroundColor = originalColors[2];
				grid.CaptionBackColor = originalColors[3];
				grid.CaptionForeColor = originalColors[4];
				grid.ForeColor = originalColors[5];
				grid.GridLineColor = originalColors[6];
				grid.HeaderBackColor = originalColors[7];
				grid.HeaderForeColor = originalColors[8];
				grid.LinkColor = originalColors[9];
				grid.ParentRowsBackColor = originalColors[10];
				grid.ParentRowsForeColor = originalColors[11];
				grid.SelectionBackColor = originalColors[12];
				grid.SelectionForeColor = originalColors[13];
			}
			catch
			{
			}
		}
	}
}
