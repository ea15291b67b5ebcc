/*
 * Skins a DateTimePicker by intercepting its window messages in QJ and routing size, focus, paint,
 * cursor, mouse and parent-notify messages to private handlers that draw the field and its
 * drop-down button from the skin object held in GJ. InitializeLayout runs lazily on the first
 * paint or non-client paint. It decides whether the window has a non-client border and feeds the
 * client rectangle into the layout object, which later answers hit tests and supplies the button
 * and text rectangles. Mouse handlers keep buttonState and hotPart in step and redraw the button
 * at once through DrawButton, while PaintClient and PaintButton do full repaints. UJ and VJ swap
 * the calendar colours between skin colours and the originals captured in the constructor; UJ and
 * OnParentNotify look for the msctls_updown32 child and raise FC when it is found.
 */
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace A
{
	internal sealed class DateTimePickerSubClasser : L, JB, S
	{
		private const int ButtonInset = 2;
		private const int ButtonWidthAdjust = 6;
		private const int BorderInset = 2;
		private DateTimePicker picker;
		private BF skin;
		private BM layout;
		private LG buttonState;
		private RG hotPart;
		/// <summary>
		/// Original calendar colours in fixed slots: 0 fore, 1 month background, 2 title back, 3
		/// title fore, 4 trailing fore. ApplyCalendarColors reads them to choose which to replace,
		/// and RestoreCalendarColors writes them back.
		/// </summary>
		private Color[] calendarColors;
		/// <summary>
		/// Handle of the msctls_updown32 child, found either when UJ is given a handle or when a
		/// child-creation notification arrives; stays zero while no such child exists.
		/// </summary>
		private IntPtr upDownHandle;
		/// <summary>
		/// Set by InitializeLayout when client and window rectangles differ in SB; selects the
		/// bordered paths (OnNcPaint, PaintButton) over the full client paint in PaintClient.
		/// </summary>
		private bool hasNonClientBorder;
		/// <summary>
		/// False until the first paint or non-client paint; nothing in this class resets it, so
		/// later changes reach the layout only through OnSize.
		/// </summary>
		private bool layoutInitialized;
		/// <summary>
		/// Keeps VL(2u) from being called again on every mouse move; cleared on mouse leave so the
		/// next move calls it again.
		/// </summary>
		private bool mouseTracking;
		private JM upDownCreated;
		/// <summary>
		/// Snapshots the picker's five calendar colours before any skinning, so they can be
		/// restored later and so ApplyCalendarColors can tell which ones were system colours.
		/// </summary>
		public DateTimePickerSubClasser(DateTimePicker picker) : base(picker)
		{
			this.picker = picker;
			this.layout = new BM();
			this.calendarColors = new Color[5];
			ref Color foreColor = ref this.calendarColors[0];
			foreColor = this.picker.CalendarForeColor;
			ref Color monthBackground = ref this.calendarColors[1];
			monthBackground = this.picker.CalendarMonthBackground;
			ref Color titleBackColor = ref this.calendarColors[2];
			titleBackColor = this.picker.CalendarTitleBackColor;
			ref Color titleForeColor = ref this.calendarColors[3];
			titleForeColor = this.picker.CalendarTitleForeColor;
			ref Color trailingForeColor = ref this.calendarColors[4];
			trailingForeColor = this.picker.CalendarTrailingForeColor;
		}
		protected override void QJ(ref Message m)
		{
			// While MJ is set, focus, mouse-move, left-button and mouse-leave messages skip the
			// skinned handlers and get only default processing.
			if (this.MJ)
			{
				switch (m.Msg)
				{
				case 7:
				case 8:
				case 512:
				case 513:
				case 514:
				case 515:
				case 675:
					base.QJ(ref m);
					return;
				}
			}
			// Message numbers are the Win32 ids: 5 size, 7 and 8 focus gained and lost, 15 paint,
			// 20 erase background, 32 set cursor, 133 non-client paint, 512 to 515 mouse move,
			// left down, left up and left double-click, 528 parent notify, 675 mouse leave, 792
			// print client.
			switch (m.Msg)
			{
			case 5:
				this.OnSize(ref m);
				return;
			case 7:
				this.OnSetFocus(ref m);
				return;
			case 8:
				this.OnKillFocus(ref m);
				return;
			case 15:
				this.OnPaint(ref m);
				return;
			case 20:
				this.OnEraseBackground(ref m);
				return;
			case 32:
				this.OnSetCursor(ref m);
				return;
			case 133:
				this.OnNcPaint(ref m);
				return;
			case 512:
				this.OnMouseMove(ref m);
				return;
			case 513:
				this.OnMouseDown(ref m);
				return;
			case 514:
				this.OnMouseUp(ref m);
				return;
			// A double-click is handled as one more press.
			case 515:
				this.OnMouseDown(ref m);
				return;
			case 528:
				this.OnParentNotify(ref m);
				return;
			case 675:
				this.OnMouseLeave(ref m);
				return;
			case 792:
				this.OnPrintClient(ref m);
				return;
			}
			base.QJ(ref m);
		}
		private void OnPaint(ref Message m)
		{
			// Default painting runs first, so the skinned drawing below lands on top of it.
			base.QJ(ref m);
			if (!this.layoutInitialized)
			{
				this.InitializeLayout();
			}
			if (this.hasNonClientBorder)
			{
				// With a non-client border only the button is redrawn here; the frame itself is
				// drawn by OnNcPaint.
				this.PaintButton(IntPtr.Zero);
				return;
			}
			this.PaintClient(IntPtr.Zero);
		}
		private void OnEraseBackground(ref Message m)
		{
			IntPtr hdc = m.WParam;
			CD.WB bounds = global::A.J.N(this.layout.GD);
			if (CD.yx(m.HWnd))
			{
				CD.A(hdc, ref bounds, this.skin.MB.H);
			}
			else
			{
				CD.A(hdc, ref bounds, this.skin.BC.H);
			}
			// A non-zero result tells Windows the background has been erased, so no default erase
			// follows.
			m.Result = new IntPtr(1);
		}
		private void OnPrintClient(ref Message m)
		{
			IntPtr hdc = m.WParam;
			if (hdc != IntPtr.Zero)
			{
				if (this.hasNonClientBorder)
				{
					this.PaintButton(hdc);
				}
				else
				{
					this.PaintClient(hdc);
				}
			}
			// A zero device context is ignored and nothing is drawn.
			m.Result = IntPtr.Zero;
		}
		private void OnNcPaint(ref Message m)
		{
			if (!this.layoutInitialized)
			{
				this.InitializeLayout();
			}
			if (this.hasNonClientBorder)
			{
				IntPtr hdc = CD.A(m.HWnd, IntPtr.Zero, 3u);
				DJ windowRect = global::A.J.W(m.HWnd);
				QJ canvas = this.skin.IB(windowRect.SB);
				canvas.Y(hdc);
				DJ destRect = windowRect;
				destRect.Q(2);
				// CD.J runs only when destRect, after Q(2), still has positive TB and UB.
				if (destRect.TB > 0 && destRect.UB > 0)
				{
					CD.J(hdc, destRect.IB, destRect.KB, destRect.LB, destRect.MB);
				}
				this.skin.VB(canvas, windowRect, UK.A);
				canvas.Z(hdc);
				CD.zi(hdc, IntPtr.Zero);
				CD.F(m.HWnd, hdc);
				// base.QJ is not called on this path, so the default non-client painting never
				// runs over the skinned frame.
				m.Result = IntPtr.Zero;
				return;
			}
			base.QJ(ref m);
		}
		private void OnParentNotify(ref Message m)
		{
			base.QJ(ref m);
			// Runs the lookup only when J.K of WParam is 1 (the create code a parent notify
			// carries) and no up-down child has been found yet.
			if (global::A.J.K(m.WParam) == 1 && this.upDownHandle == IntPtr.Zero)
			{
				this.upDownHandle = CD.D(m.HWnd, IntPtr.Zero, "msctls_updown32", IntPtr.Zero);
				if (this.upDownHandle != IntPtr.Zero)
				{
					this.RaiseUpDownCreated(this, new KM(this.upDownHandle));
				}
			}
		}
		private void OnSize(ref Message m)
		{
			// The layout is updated before default handling, so any paint the resize triggers
			// already sees the new size.
			this.layout.DD(new DJ(global::A.J.H(m.LParam)));
			base.QJ(ref m);
		}
		private void OnSetFocus(ref Message m)
		{
			base.QJ(ref m);
			this.InvalidateButton();
		}
		private void OnKillFocus(ref Message m)
		{
			base.QJ(ref m);
			this.InvalidateButton();
		}
		private void OnMouseMove(ref Message m)
		{
			base.QJ(ref m);
			this.InvalidateButton();
			// ShowUpDown shows spin buttons in place of the drop-down, so button hover tracking is
			// skipped then.
			if (!this.picker.ShowUpDown)
			{
				EJ pos = global::A.J.H(m.LParam);
				RG part = this.layout.ED(pos);
				// LG.A is the no-flags state that GetButtonState tests against, so the first move
				// marks the button hovered with B.
				if (this.buttonState == LG.A)
				{
					this.buttonState = LG.B;
				}
				if (!this.mouseTracking)
				{
					this.VL(2u);
					this.mouseTracking = true;
				}
				// Redraws only when the part under the cursor changes, and draws the hover look
				// only when the new part is C.
				if (part != this.hotPart)
				{
					if (part == RG.C)
					{
						this.DrawButton(VK.B);
					}
					this.hotPart = part;
				}
			}
		}
		private void OnMouseDown(ref Message m)
		{
			base.QJ(ref m);
			this.InvalidateButton();
			if (!this.picker.ShowUpDown)
			{
				EJ pos = global::A.J.H(m.LParam);
				this.hotPart = this.layout.ED(pos);
				if (this.hotPart == RG.C)
				{
					// When VH.T is set, a press on the button always shows the pressed state
					// without checking the physical mouse button.
					if (VH.T)
					{
						this.buttonState |= LG.C;
						this.DrawButton(VK.C);
						return;
					}
					// Otherwise the press counts only if the left button is still down; if it has
					// already been released, the state resets to A.
					if ((Control.MouseButtons & MouseButtons.Left) != MouseButtons.None)
					{
						this.buttonState |= LG.C;
					}
					else
					{
						this.buttonState = LG.A;
					}
					this.DrawButton((this.buttonState == LG.C) ? VK.C : VK.A);
				}
			}
		}
		private void OnMouseUp(ref Message m)
		{
			base.QJ(ref m);
			this.InvalidateButton();
			if (!this.picker.ShowUpDown)
			{
				EJ pos = global::A.J.H(m.LParam);
				this.hotPart = this.layout.ED(pos);
				if (this.hotPart == RG.C)
				{
					// Clears only the pressed bit, so hover stays set.
					this.buttonState &= ~LG.C;
					this.DrawButton(VK.A);
				}
			}
		}
		private void OnMouseLeave(ref Message m)
		{
			base.QJ(ref m);
			if (!this.picker.ShowUpDown)
			{
				// Resets state fully, so the next mouse move calls VL again and works out the hot
				// part afresh.
				this.buttonState = LG.A;
				this.mouseTracking = false;
				this.DrawButton(VK.A);
				this.hotPart = RG.A;
			}
		}
		private void OnSetCursor(ref Message m)
		{
			base.QJ(ref m);
			if (this.hasNonClientBorder && this.hotPart == RG.C)
			{
				this.InvalidateButton();
			}
		}
		public override object GJ
		{
			get
			{
				return this.skin;
			}
			set
			{
				// The cast throws InvalidCastException for a value that is not a BF; null passes
				// through.
				this.skin = (BF)value;
				base.GJ = value;
			}
		}
		public override void FJ()
		{
			base.FJ();
			if (this.HJ)
			{
				if (this.hasNonClientBorder)
				{
					// SL runs only for the bordered layout; the calendar colours are applied again
					// in both cases.
					this.SL();
				}
				this.ApplyCalendarColors();
				CD.B(this.OJ, 21u, 0, 0u);
			}
		}
		void S.BK()
		{
			this.ApplyCalendarColors();
		}
		void S.CK()
		{
			this.RestoreCalendarColors();
		}
		public event JM FC
		{
			// Synchronized accessors lock on the instance while the delegate list is combined or
			// removed.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.upDownCreated = (JM)Delegate.Combine(this.upDownCreated, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.upDownCreated = (JM)Delegate.Remove(this.upDownCreated, value);
			}
		}
		public IntPtr HK
		{
			get
			{
				return this.upDownHandle;
			}
		}
		protected override void RJ(bool disposing)
		{
			// References are dropped only when disposing and KJ is still false.
			if (disposing && !this.KJ)
			{
				this.upDownCreated = null;
				this.calendarColors = null;
				this.skin = null;
				this.picker = null;
			}
			base.RJ(disposing);
		}
		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			// The up-down child may already exist at this point; if it does not, OnParentNotify
			// finds it when it is created later.
			this.upDownHandle = CD.D(handle, IntPtr.Zero, "msctls_updown32", IntPtr.Zero);
			if (this.upDownHandle != IntPtr.Zero)
			{
				this.RaiseUpDownCreated(this, new KM(this.upDownHandle));
			}
			this.ApplyCalendarColors();
			if (VH.X)
			{
				this.WL(false);
			}
			CD.B(this.OJ, 21u, 0, 0u);
			CD.D(handle, IntPtr.Zero, IntPtr.Zero, 1029u);
		}
		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			this.RestoreCalendarColors();
			if (VH.X)
			{
				this.WL(true);
			}
			CD.D(handle, IntPtr.Zero, IntPtr.Zero, 1029u);
		}
		private void InitializeLayout()
		{
			DJ clientRect = global::A.J.Y(this.OJ);
			DJ windowRect = global::A.J.W(this.OJ);
			this.hasNonClientBorder = (clientRect.SB != windowRect.SB);
			if (!this.picker.ShowUpDown)
			{
				// Width reserved for the button: the system vertical scroll bar width in drop-down
				// mode, 0 with spin buttons.
				this.layout.MG = SystemInformation.VerticalScrollBarWidth;
			}
			else
			{
				this.layout.MG = 0;
			}
			if (!this.hasNonClientBorder)
			{
				// LG takes the skin's CC value only without a non-client border, because the
				// bordered case draws its frame in OnNcPaint.
				this.layout.LG = this.skin.CC;
			}
			else
			{
				this.layout.LG = 0;
			}
			this.layout.DD(clientRect);
			this.layoutInitialized = true;
		}
		/// <summary>
		/// Runs only when skin.TB is set. Only colours that were system colours at construction are
		/// replaced, each by the skin's colour for the same KnownColor; other colours stay as they
		/// are, and an exception in any assignment is swallowed and skips the remaining ones.
		/// </summary>
		private void ApplyCalendarColors()
		{
			if (this.skin.TB)
			{
				try
				{
					if (this.calendarColors[0].IsSystemColor)
					{
						this.picker.CalendarForeColor = ((D)this.skin).JB(this.calendarColors[0].ToKnownColor()).V();
					}
					if (this.calendarColors[1].IsSystemColor)
					{
						this.picker.CalendarMonthBackground = ((D)this.skin).JB(this.calendarColors[1].ToKnownColor()).V();
					}
					if (this.calendarColors[2].IsSystemColor)
					{
						this.picker.CalendarTitleBackColor = ((D)this.skin).JB(this.calendarColors[2].ToKnownColor()).V();
					}
					if (this.calendarColors[3].IsSystemColor)
					{
						this.picker.CalendarTitleForeColor = ((D)this.skin).JB(this.calendarColors[3].ToKnownColor()).V();
					}
					if (this.calendarColors[4].IsSystemColor)
					{
						this.picker.CalendarTrailingForeColor = ((D)this.skin).JB(this.calendarColors[4].ToKnownColor()).V();
					}
				}
				catch
				{
				}
			}
		}
		/// <summary>
		/// Writes back all five captured colours, including ones that were never replaced.
		/// </summary>
		private void RestoreCalendarColors()
		{
			if (this.skin.TB)
			{
				try
				{
					this.picker.CalendarForeColor = this.calendarColors[0];
					this.picker.CalendarMonthBackground = this.calendarColors[1];
					this.picker.CalendarTitleBackColor = this.calendarColors[2];
					this.picker.CalendarTitleForeColor = this.calendarColors[3];
					this.picker.CalendarTrailingForeColor = this.calendarColors[4];
				}
				catch
				{
				}
			}
		}
		private void RaiseUpDownCreated(object sender, KM e)
		{
			if (this.upDownCreated != null)
			{
				this.upDownCreated(sender, e);
			}
		}
		/// <summary>
		/// The bordered case invalidates NG with IB lowered by 6; the other case calls CD.G and
		/// then uses LD after Q(1, 1). Both pass false as the last argument to CD.yw.
		/// </summary>
		private void InvalidateButton()
		{
			CD.WB invalidRect = default(CD.WB);
			if (this.hasNonClientBorder)
			{
				DJ buttonRect = this.layout.NG;
				buttonRect.IB -= 6;
				invalidRect = global::A.J.N(buttonRect);
			}
			else
			{
				CD.G(this.OJ, IntPtr.Zero);
				DJ textRect = this.layout.LD;
				textRect.Q(1, 1);
				invalidRect = global::A.J.N(textRect);
			}
			CD.yw(this.OJ, ref invalidRect, false);
		}
		/// <summary>
		/// Draws the whole field into a canvas sized from GD.SB and copies it to the target DC. A
		/// zero targetDc makes it fetch and release the window's own DC, so print-client callers
		/// keep their own. The disabled state VK.D picks frame style UK.B and brush LB.
		/// </summary>
		private void PaintClient(IntPtr targetDc)
		{
			IntPtr hdc = targetDc;
			if (hdc == IntPtr.Zero)
			{
				hdc = CD.F(this.OJ);
			}
			QJ canvas = this.skin.IB(this.layout.GD.SB);
			CD.J(hdc, this.layout.LD.IB, this.layout.LD.KB, this.layout.LD.LB, this.layout.LD.MB);
			VK state = this.GetButtonState();
			this.skin.VB(canvas, this.layout.GD, (state == VK.D) ? UK.B : UK.A);
			if (!this.picker.ShowUpDown)
			{
				GJ buttonBrush = (state != VK.D) ? this.skin.MB : this.skin.LB;
				DJ buttonRect = this.layout.NG;
				buttonRect.Q(2);
				canvas.NB(buttonRect, buttonBrush);
				// The button area is filled twice: once as NG after Q(2), then again with HB
				// lowered by 6.
				buttonRect.HB -= 6;
				canvas.NB(buttonRect, buttonBrush);
				this.skin.GD(canvas, this.layout.NG, state);
			}
			canvas.XB(hdc);
			CD.zi(hdc, IntPtr.Zero);
			if (targetDc == IntPtr.Zero)
			{
				CD.F(this.OJ, hdc);
			}
		}
		/// <summary>
		/// Bordered variant that redraws only the button. Nothing is drawn with ShowUpDown set, but
		/// a DC fetched here is still released.
		/// </summary>
		private void PaintButton(IntPtr targetDc)
		{
			IntPtr hdc = targetDc;
			if (hdc == IntPtr.Zero)
			{
				hdc = CD.F(this.OJ);
			}
			if (!this.picker.ShowUpDown)
			{
				QJ canvas = this.skin.IB(this.layout.GD.SB);
				canvas.Y(hdc);
				VK state = this.GetButtonState();
				GJ buttonBrush = (state != VK.D) ? this.skin.MB : this.skin.LB;
				DJ buttonRect = this.layout.NG;
				buttonRect.IB -= 6;
				canvas.NB(buttonRect, buttonBrush);
				DJ glyphRect = this.layout.NG;
				this.skin.GD(canvas, glyphRect, state);
				canvas.Z(hdc);
			}
			if (targetDc == IntPtr.Zero)
			{
				CD.F(this.OJ, hdc);
			}
		}
		/// <summary>
		/// Immediate redraw with a given state, used by mouse handlers without waiting for a paint
		/// message; it always uses the window's own DC.
		/// </summary>
		private void DrawButton(VK state)
		{
			IntPtr hdc = CD.F(this.OJ);
			QJ canvas = this.skin.IB(this.layout.GD.SB);
			canvas.Y(hdc);
			GJ buttonBrush = (state != VK.D) ? this.skin.MB : this.skin.LB;
			if (this.hasNonClientBorder)
			{
				DJ buttonRect = this.layout.NG;
				buttonRect.IB -= 6;
				canvas.NB(buttonRect, buttonBrush);
				buttonRect.IB += 6;
			}
			else
			{
				DJ innerRect = this.layout.NG;
				innerRect.Q(2);
				canvas.NB(innerRect, buttonBrush);
				innerRect.HB -= 6;
				canvas.NB(innerRect, buttonBrush);
			}
			this.skin.GD(canvas, this.layout.NG, state);
			canvas.Z(hdc);
			CD.F(this.OJ, hdc);
		}
		/// <summary>
		/// Priority is disabled (D) over pressed (C) over hovered (B) over normal (A); for example
		/// buttonState B|C on an enabled picker yields VK.C.
		/// </summary>
		private VK GetButtonState()
		{
			VK result;
			if (!this.picker.Enabled)
			{
				result = VK.D;
			}
			else
			{
				if ((this.buttonState & LG.C) != LG.A)
				{
					result = VK.C;
				}
				else
				{
					if ((this.buttonState & LG.B) != LG.A)
					{
						result = VK.B;
					}
					else
					{
						result = VK.A;
					}
				}
			}
			return result;
		}
	}
}
