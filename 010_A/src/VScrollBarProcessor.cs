using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Drawing;

namespace A {
	/// <summary>
	/// Provides a skinning engine for the <see cref="VScrollBar"/> control.
	/// </summary>
	internal sealed class VScrollBarProcessor : ControlProcessor {
		/// <summary>Identifies the timer used for automatic scrolling.</summary>
		private const int SchedulerId = 6503;
		/// <summary>Specifies the start delay of the automation scroll timer.</summary>
		private const int TimerDelay = 280;
		/// <summary>Specifies the interval of the automation scroll timer.</summary>
		private const int TimerInterval = 90;
		/// <summary>Specifies the distance the mouse has to be away from the thumb, before it stops holding it.</summary>
		private const int ThumbTrackThreshold = 6;

		/// <summary>
		/// Only the shown handlers read or write these fields; each handler keeps them in step with
		/// one mouse or focus event.
		/// </summary>
		private VScrollBar vsb;
		private VScrollBarAppearance vba;
		private ScrollBarLayout sbl;
		private ScrollBarHitArea element;
		private MouseButtons button;
		private EntityState entState;
		private DisplayPoint thumbTrackPoint;
		private int thumbTrackDifference;
		private bool focused, tracking;

		/// <summary>
		/// Constructs a new instance of the processor.
		/// </summary>
		/// <param name="Parent"></param>
		public VScrollBarProcessor(VScrollBar Parent) : base(Parent) {
			this.vsb = Parent;
			// Starts at -1 so the first thumb drag always differs from the stored position and
			// sends a scroll notification.
			this.thumbTrackDifference = -1;
			this.sbl = new ScrollBarLayout();
		}

		/// <summary>
		/// With owner draw on, focus and left-button messages bypass the skinned handlers and go to
		/// the base processor; painting and scroll info are still handled here.
		/// </summary>
		protected override void ProcessMessage(ref Message msg) {
			// If the control has ownerdraw on,let it go.
			if (this.ownerDraw) {
				switch(msg.Msg) {
					case (int)WindowsMessage.SETFOCUS:
					case (int)WindowsMessage.KILLFOCUS:
					case (int)WindowsMessage.MOUSEMOVE:
					case (int)WindowsMessage.LBUTTONDOWN:
					case (int)WindowsMessage.LBUTTONUP:
					case (int)WindowsMessage.LBUTTONDBLCLK:
						base.ProcessMessage(ref msg);
						return;
				}
			}

			// Continue processing messages normally.
			switch (msg.Msg) {
				case (int)WindowsMessage.ERASEBKGND:
					this.WindowsMessage_WM_ERASEBKGND(ref msg); break;
				case (int)WindowsMessage.PRINTCLIENT:
					this.WindowsMessage_WM_PRINTCLIENT(ref msg); break;
				case (int)WindowsMessage.PAINT:
					this.WindowsMessage_WM_PAINT(ref msg); break;
				case (int)WindowsMessage.SIZE:
					this.WindowsMessage_WM_SIZE(ref msg); break;
				case (int)WindowsMessage.SBM_SETSCROLLINFO:
					this.WindowsMessage_SBM_SETSCROLLINFO(ref msg); break;
				case (int)WindowsMessage.SBM_GETSCROLLINFO:
					this.WindowsMessage_SBM_GETSCROLLINFO(ref msg); break;
				case (int)WindowsMessage.SETFOCUS:
					this.WindowsMessage_WM_SETFOCUS(ref msg); break;
				case (int)WindowsMessage.KILLFOCUS:
					this.WindowsMessage_WM_KILLFOCUS(ref msg); break;
				case (int)WindowsMessage.TIMER:
					this.WindowsMessage_WM_TIMER(ref msg); break;
				case (int)WindowsMessage.MOUSEMOVE:
					this.WindowsMessage_WM_MOUSEMOVE(ref msg); break;
				case (int)WindowsMessage.MOUSELEAVE:
					this.WindowsMessage_WM_MOUSELEAVE(ref msg); break;
				case (int)WindowsMessage.LBUTTONDOWN:
					this.WindowsMessage_WM_LBUTTONDOWN(ref msg); break;
				case (int)WindowsMessage.LBUTTONUP:
					this.WindowsMessage_WM_LBUTTONUP(ref msg); break;
				case (int)WindowsMessage.LBUTTONDBLCLK:
					// A double click is handled as a second press, so a fast double click on an
					// arrow scrolls twice.
					this.WindowsMessage_WM_LBUTTONDOWN(ref msg); break;
				default:
					base.ProcessMessage(ref msg);
					break;
			}
		}

		#region Message Handlers

		/// <summary>
		/// Handles the <see cref="WindowsMessage.ERASEBKGND"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_ERASEBKGND(ref Message msg) {
			// Specify to Windows that we handled the message.
			msg.Result = new IntPtr(1);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.PRINTCLIENT"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_PRINTCLIENT(ref Message msg) {
			IntPtr deviceContext = msg.WParam;

			// Repaint the background of the user requested device context.
			if (deviceContext != IntPtr.Zero) {
				this.RepaintBackground(deviceContext);
			}

			// Specify to Windows that we handled the message.
			msg.Result = IntPtr.Zero;
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.PAINT"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_PAINT(ref Message msg) {
			// Need a container device context if there is one.
			if (msg.WParam != IntPtr.Zero) {
				this.RepaintBackground(msg.WParam);
			}
			else {
				// Repaint the background in case there's a palette.
				if (this.MustPaintPalette) { this.PaintPalette(ref msg); }

				// Create a new device context.
				UnsafeNativeMethods.PAINTSTRUCT defaultDc;
				// BeginPaint must always be paired with the EndPaint below, even when the paint
				// rectangle is empty.
				IntPtr deviceContext = UnsafeNativeMethods.BeginPaint(msg.HWnd, out defaultDc);

				// Render the background on it.
				DisplayObject bounds = JJCommon.CreateRectangle(defaultDc.rcPaint);

				// An invalid paint rectangle skips drawing, but EndPaint still runs and the
				// listener is still notified with that rectangle.
				if (bounds.IsValid) {
					DisplayObject displayObject = JJCommon.GetWindowBounds(msg.HWnd);
					MemoryDisplayObject canvas = this.vba.CreateGraphics(displayObject.Size);
					// The canvas covers the whole window, but only the invalid region is drawn and
					// copied to the screen.
					canvas.AttachClippingArea(bounds);
					this.OnDrawBackground(canvas, displayObject, bounds);
					canvas.CopyTo(deviceContext, bounds);
				}

				UnsafeNativeMethods.EndPaint(msg.HWnd, ref defaultDc);

				if (this.PaintListener != null) {
					this.PaintListener.Notify(bounds);
				}
			}

			// Specify to Windows that we handled the message.
			msg.Result = IntPtr.Zero;
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.SIZE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_SIZE(ref Message msg) {
			// The base processor sees the size first; LParam then carries the new client width in
			// the low word and height in the high word.
			base.ProcessMessage(ref msg);
			Size size = DisplayPoint.ToSize(JJCommon.BuildPoint(msg.LParam));
			this.sbl.UpdateClientArea(new DisplayObject(size));
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.SBM_SETSCROLLINFO"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_SBM_SETSCROLLINFO(ref Message msg) {
			// Fields absent from the mask keep the values the layout already has, so a
			// position-only update leaves range and page as they were.
			ScrollInfo info = (ScrollInfo)Marshal.PtrToStructure(msg.LParam, typeof(ScrollInfo));

			int minimum = this.sbl.Minimum;
			int maximum = this.sbl.Maximum;
			int value = this.sbl.Value;
			int largeChange = this.sbl.LargeChange;

			// SIF_POS
			if ((info.Mask & 4u) != 0u) {
				value = info.Position;
			}
			// SIF_PAGE
			if ((info.Mask & 2u) != 0u) {
				largeChange = info.Page;
			}
			// SIF_RANGE
			if ((info.Mask & 1u) != 0u) {
				minimum = info.Minimum;
				maximum = info.Maximum;
			}

			// The layout gets the merged values; the value it keeps is what gets returned.
			this.sbl.UpdateScrollBarMetrics(minimum, maximum, value, largeChange);

			// While the thumb is the active element, this redraw is skipped so the thumb does not
			// flash back to Normal during a drag.
			if (this.element != ScrollBarHitArea.Thumb) {
				this.DoRedrawElement(ScrollBarHitArea.Thumb, ElementState.Normal);
			}

			// SBM_SETSCROLLINFO returns the current position, so the layout's value is returned,
			// which may differ from the requested one.
			msg.Result = new IntPtr(this.sbl.Value);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.SBM_GETSCROLLINFO"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_SBM_GETSCROLLINFO(ref Message msg) {
			// The caller's structure is read, changed and written back in place, so all other
			// fields come back as they were passed.
			ScrollInfo info = (ScrollInfo)Marshal.PtrToStructure(msg.LParam, typeof(ScrollInfo));

			// SIF_TRACKPOS
			if ((info.Mask & 16u) != 0u) {
				// Only the track position is filled in here; other requested fields are left as
				// the caller passed them.
				info.TrackPosition = this.sbl.ThumbPosition;
			}

			// The last argument is false, so nothing held by the old structure is freed before the
			// copy.
			Marshal.StructureToPtr(info, msg.LParam, false);
			msg.Result = new IntPtr(1);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.TIMER"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_TIMER(ref Message msg) {
			int timerId = JJCommon.ToInt32(msg.WParam);

			// Timers with other IDs go to the base processor.
			if (timerId == SchedulerId) {
				// Stop scrolling once the button has been released.
				if ((this.button & MouseButtons.Left) == 0) {
					UnsafeNativeMethods.KillTimer(msg.HWnd, new UIntPtr((uint)SchedulerId));
					return;
				}

				// Continue with the regular interval.
				UnsafeNativeMethods.SetTimer(msg.HWnd, new UIntPtr((uint)SchedulerId), TimerInterval, IntPtr.Zero);
				// Each tick repeats the action of the element that was pressed, not the one under
				// the cursor.
				this.DoEat(this.element, false);
				return;
			}

			base.ProcessMessage(ref msg);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.SETFOCUS"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_SETFOCUS(ref Message msg) {
			base.ProcessMessage(ref msg);
			this.focused = true;
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.KILLFOCUS"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_KILLFOCUS(ref Message msg) {
			base.ProcessMessage(ref msg);
			this.focused = false;
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.MOUSEMOVE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_MOUSEMOVE(ref Message msg) {
			DisplayPoint location = JJCommon.BuildPoint(msg.LParam);
			ScrollBarHitArea hit = this.sbl.DiscoverHit(location);

			// The mouse has just entered the control.
			if (this.entState == EntityState.Normal) {
				// Normal means the mouse has just entered; if the left button is already down it
				// enters as pressed.
				this.entState = EntityState.Hot;
				// MK_LBUTTON
				if ((JJCommon.ToInt32(msg.WParam) & 1) != 0) {
					this.entState |= EntityState.Pressed;
					this.button = MouseButtons.Left;
				}
			}

			// Request a notification when the mouse leaves the control.
			if (!this.tracking) {
				// 2u is TME_LEAVE, so WM_MOUSELEAVE arrives once; the flag blocks repeat requests
				// until that message clears it.
				this.TrackMouseEvent(2u);
				this.tracking = true;
			}

			// If no button is pressed,
			if (button == MouseButtons.None) {
				// Hover redraws only happen when the element under the cursor changes, so each
				// move costs at most two partial redraws.
				if (hit != this.element) {
					if (this.element != ScrollBarHitArea.None) {
						this.DoRedrawElement(this.element, ElementState.Normal);
					}
					this.element = hit;
					this.DoRedrawElement(this.element, ElementState.Hot);
				}
			}
			else if (this.thumbTrackPoint.IsEmpty == false && button == MouseButtons.Left) {
				// The grab offset is subtracted from the cursor so the thumb keeps the same spot
				// under the pointer while dragged.
				this.sbl.ComputeThumbMovement(DisplayPoint.Subtract(location, DisplayPoint.ToSize(this.thumbTrackPoint)));
				this.DoRedrawElement(ScrollBarHitArea.Thumb, ElementState.Pressed);
				int value = this.sbl.ThumbPosition;
				// A track notification is sent only when the computed position changes, not on
				// every pixel of movement.
				if (value != this.thumbTrackDifference) {
					this.thumbTrackDifference = value;
					this.DoEat(ScrollBarHitArea.Thumb, false);
				}
			}
			// If the mouse left all elements while pressed, stop the automatic scrolling.
			else if (hit == ScrollBarHitArea.None && button == MouseButtons.Left) {
				// Leaving all elements with the button held stops auto-repeat; coming back does
				// not restart it.
				UnsafeNativeMethods.KillTimer(msg.HWnd, new UIntPtr((uint)SchedulerId));
			}
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.LBUTTONDBLCLK"/> and <see cref="WindowsMessage.LBUTTONDOWN"/> messages.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_LBUTTONDOWN(ref Message msg) {
			DisplayPoint location = JJCommon.BuildPoint(msg.LParam);

			// It's pressed now.
			this.entState |= EntityState.Pressed;
			// Capture keeps move and button-up messages coming while the cursor is outside the
			// control.
			this.button = MouseButtons.Left;

			// Capture the mouse input.
			UnsafeNativeMethods.SetCapture(msg.HWnd);

			// If we're not on the thumb,
			if (this.element != ScrollBarHitArea.Thumb) {
				// Redraw it.
				this.DoRedrawElement(this.element, ElementState.Pressed);
				// Notify the parent window of the scroll.
				this.DoEat(this.element, false);
				// Begin the timer, to allow automatic scrolling.
				UnsafeNativeMethods.SetTimer(msg.HWnd, new UIntPtr((uint)SchedulerId), TimerDelay, IntPtr.Zero);
				return;
			}

			// Save the offset at which we begin tracking so that we can compare them later.
			this.thumbTrackPoint = DisplayPoint.Subtract(location, DisplayPoint.ToSize(this.sbl.ThumbBounds.Location));
			this.DoEat(this.element, false);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.LBUTTONUP"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_LBUTTONUP(ref Message msg) {
			// It's not pressed now.
			this.entState &= ~(EntityState.Pressed);
			// The stored button is cleared first so a pending timer tick sees no left button and
			// kills the timer.
			this.button = MouseButtons.None;

			// End the mouse capture.
			UnsafeNativeMethods.ReleaseCapture();

			// If the thumb was tracked, report its final position.
			if (this.thumbTrackPoint.IsEmpty == false) {
				// The grab point is cleared before notifying, so the thumb's final report is
				// SB_THUMBPOSITION, not SB_THUMBTRACK.
				this.thumbTrackPoint = DisplayPoint.Empty;
				if (this.element == ScrollBarHitArea.Thumb) {
					this.DoEat(this.element, false);
				}
			}

			// SB_ENDSCROLL always follows, even when no scroll took place.
			this.DoEat(this.element, true);
			this.DoRedrawElement(this.element, ElementState.Hot);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.MOUSELEAVE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_MOUSELEAVE(ref Message msg) {
			base.ProcessMessage(ref msg);
			this.entState = EntityState.Normal;
			this.tracking = false;
			// The last hovered element is redrawn as Normal before it is forgotten.
			this.DoRedrawElement(this.element, ElementState.Normal);
			this.element = ScrollBarHitArea.None;
		}

		#endregion

		public override object VisualProperties {
			get { return this.vba; }
			// The layout uses the appearance data for its metrics, so setting the appearance also
			// updates the layout.
			set { this.vba = (VScrollBarAppearance)value; this.sbl.EntityData = this.vba.Data; base.VisualProperties = value; }
		}

		protected override void DisposeVariables(bool release) {
			if (release) {
				if (base.IsDisposed == false) {
					this.vba = null;
					this.sbl = null;
					this.vsb = null;
				}
			}
			base.DisposeVariables(release);
		}

		/// <summary>
		/// Repaints the whole control on the device context specified.
		/// </summary>
		/// <param name="deviceContext">The target device context.</param>
		private void RepaintBackground(IntPtr deviceContext) {
			DisplayObject displayObject = JJCommon.GetWindowBounds(this.Handle);
			MemoryDisplayObject canvas = this.vba.CreateGraphics(displayObject.Size);
			// Here the whole window is both the drawing area and the clip.
			this.OnDrawBackground(canvas, displayObject, displayObject);
			canvas.CopyTo(deviceContext, displayObject);
		}

		private void OnDrawBackground(MemoryDisplayObject canvas, DisplayObject displayObject, DisplayObject clipBounds) {
			// Determine entity state.
			ElementState state = ElementState.Normal;
			if (this.vsb.Enabled == false) {
				state = ElementState.Disabled;
			}

			// Enqueue the parts for rendering.
			this.vba.DrawEntity(canvas, this.sbl.UpArrowBounds, ScrollBarParts.UpArrow, state);
			this.vba.DrawEntity(canvas, this.sbl.DownArrowBounds, ScrollBarParts.DownArrow, state);
			this.vba.DrawEntity(canvas, this.sbl.UpperShaftBounds, ScrollBarParts.UpperShaft, state);
			this.vba.DrawEntity(canvas, this.sbl.LowerShaftBounds, ScrollBarParts.LowerShaft, state);
			// The thumb is drawn last so it sits over both shaft parts.
			this.vba.DrawEntity(canvas, this.sbl.ThumbBounds, ScrollBarParts.Thumb, state);
			if (this.focused) {
				// No focus cue is drawn while the thumb has empty bounds.
				if (this.sbl.ThumbBounds.IsEmpty == false) {
					this.vba.DrawFocusRectangle(canvas, this.sbl.ThumbBounds);
				}
			}
		}

		protected override void OnAfterSkinChanged(IntPtr Parent) {
			base.OnAfterSkinChanged(Parent);

			this.sbl.EntityData = this.vba.Data;
			// Metrics are reloaded from the control because the new skin's data can change arrow
			// and thumb sizes.
			this.sbl.UpdateScrollBarMetrics(this.vsb.Minimum, this.vsb.Maximum, this.vsb.Value, this.vsb.LargeChange);
			this.sbl.UpdateClientArea(DisplayObject.CreateDisplayObject(this.vsb.ClientRectangle));
			this.focused = this.vsb.Focused;
			this.RegenerateNonClientArea();
		}

		protected override void OnBeforeSkinChanged(IntPtr Parent) {
			base.OnBeforeSkinChanged(Parent);
			this.RegenerateNonClientArea();
		}

		/// <summary>
		/// Draws the state of a scroll bar element.
		/// </summary>
		/// <param name="sbp">Scroll bar part.</param>
		/// <param name="state">Element state.</param>
		private void DoRedrawElement(ScrollBarHitArea sbp, ElementState state) {
			// This uses the window DC rather than BeginPaint, so it can draw outside WM_PAINT; it
			// is released at the end.
			IntPtr deviceContext = UnsafeNativeMethods.GetWindowDC(this.vsb.Handle);
			// The canvas is client-sized and gets only the affected element, so the copy is
			// limited to that element's bounds.
			MemoryDisplayObject mem = this.vba.CreateGraphics(this.vsb.ClientRectangle.Size);

			DisplayObject bounds = DisplayObject.Empty;

			// Draw the affected element only on the graphics, and repaint it.
			switch (sbp) {
				case ScrollBarHitArea.UpArrow:
					bounds = this.sbl.UpArrowBounds;
					this.vba.DrawEntity(mem, bounds, ScrollBarParts.UpArrow, state);
					break;
				case ScrollBarHitArea.DownArrow:
					bounds = this.sbl.DownArrowBounds;
					this.vba.DrawEntity(mem, bounds, ScrollBarParts.DownArrow, state);
					break;
				case ScrollBarHitArea.Thumb:
					// The thumb moves inside the shaft, so both shaft parts are redrawn under it
					// to erase where it was before.
					bounds = this.sbl.ShaftBounds;
					this.vba.DrawEntity(mem, this.sbl.UpperShaftBounds, ScrollBarParts.UpperShaft, ElementState.Normal);
					this.vba.DrawEntity(mem, this.sbl.LowerShaftBounds, ScrollBarParts.LowerShaft, ElementState.Normal);
					this.vba.DrawEntity(mem, this.sbl.ThumbBounds, ScrollBarParts.Thumb, state);
					break;
				case ScrollBarHitArea.ShaftUp:
				case ScrollBarHitArea.ShaftDown:
					bounds = this.sbl.ShaftBounds;
					this.vba.DrawEntity(mem, this.sbl.UpperShaftBounds, ScrollBarParts.UpperShaft, state);
					this.vba.DrawEntity(mem, this.sbl.LowerShaftBounds, ScrollBarParts.LowerShaft, state);
					this.vba.DrawEntity(mem, this.sbl.ThumbBounds, ScrollBarParts.Thumb, ElementState.Normal);
					break;
			}

			// An unknown element such as None leaves the bounds empty, so the copy covers no area.
			mem.CopyTo(deviceContext, bounds);

			UnsafeNativeMethods.ReleaseDC(this.vsb.Handle, deviceContext);
		}

		/// <summary>
		/// Sends a WM_VSCROLL message to the parent window, notifying it of the scroll bar element that the user clicked.
		/// </summary>
		/// <param name="sbp">Element that the user clicked.</param>
		/// <param name="endScroll">Whether the scroll operation has ended.</param>
		private void DoEat(ScrollBarHitArea sbp, bool endScroll) {
			// 277 = WM_VSCROLL
			if (endScroll) {
				// SB_ENDSCROLL
				UnsafeNativeMethods.SendMessage(this.vsb.Parent.Handle, 277u, 8, this.vsb.Handle);
				return;
			}

			switch (sbp) {
				case ScrollBarHitArea.UpArrow:
					// SB_LINEUP
					UnsafeNativeMethods.SendMessage(this.vsb.Parent.Handle, 277u, 0, this.vsb.Handle);
					break;
				case ScrollBarHitArea.DownArrow:
					// SB_LINEDOWN
					UnsafeNativeMethods.SendMessage(this.vsb.Parent.Handle, 277u, 1, this.vsb.Handle);
					break;
				case ScrollBarHitArea.ShaftUp:
					// SB_PAGEUP
					UnsafeNativeMethods.SendMessage(this.vsb.Parent.Handle, 277u, 2, this.vsb.Handle);
					break;
				case ScrollBarHitArea.ShaftDown:
					// SB_PAGEDOWN
					UnsafeNativeMethods.SendMessage(this.vsb.Parent.Handle, 277u, 3, this.vsb.Handle);
					break;
				case ScrollBarHitArea.Thumb:
					if (this.thumbTrackPoint.IsEmpty == false) {
						// SB_THUMBTRACK
						UnsafeNativeMethods.SendMessage(this.vsb.Parent.Handle, 277u, 5 + (this.sbl.ThumbPosition * 65536), this.vsb.Handle);
					}
					else {
						// SB_THUMBPOSITION
						UnsafeNativeMethods.SendMessage(this.vsb.Parent.Handle, 277u, 4 + (this.sbl.ThumbPosition * 65536), this.vsb.Handle);
					}
					break;
			}
		}
	}
}
