using System;
using System.Windows.Forms;
using System.Drawing;

namespace A {
	/// <summary>
	/// Provides a skinning engine for the <see cref="Button"/> control.
	/// </summary>
	internal sealed class ButtonProcessor : ControlProcessor, IAutoEffects {
		/// <summary>
		/// Button
		/// </summary>
		private Button b;
		/// <summary>
		/// Control used as the background source instead of the parent.
		/// </summary>
		private Control ctlExtra;
		/// <summary>
		/// ButtonAppearance
		/// </summary>
		private ButtonAppearance bap;
		/// <summary>
		/// Pressed and Hot are flags and can both be set at once; Normal means the mouse is
		/// outside.
		/// </summary>
		private EntityState entState;
		/// <summary>
		/// font
		/// </summary>
		private DisplayFont font;
		/// <summary>
		/// The form that owns the button.
		/// </summary>
		private Form hit;
		private Color preserveBorderColor;
		private Color preserveDownColor;
		private Color preserveOverlayColor;
		private bool hideAccelerators, hideFocus, uiStateQueried, focused, defaultRequested, tracking;

		public ButtonProcessor(Button Parent) : base(Parent) {
			// Accelerators are hidden until a UI-state message or the system setting says to show
			// them.
			this.hideAccelerators = true;
			this.hideFocus = false;
			this.b = Parent;
			this.b.FontChanged += new EventHandler(this.b_FontChanged);
			// The handler clears the cached form, so a button moved to another form finds it
			// again.
			this.b.ParentChanged += new EventHandler(this.Control_ParentChanged);
		}

		/// <summary>
		/// Gets or sets an overrideable Button.
		/// </summary>
		public override object VisualProperties { get { return this.bap; } set { this.bap = (ButtonAppearance)value; base.VisualProperties = value; } }

		public override void OnStyleChanged() {
			base.OnStyleChanged();
			if (this.IsSkinned) {
				this.ApplyFlatColors();
			}
		}

		Control IAutoEffects.target { get { return this.ctlExtra; } set { this.ctlExtra = value; } }

		protected override void ProcessMessage(ref Message msg) {
			// If the control has ownerdraw on,let it go.
			if (this.ownerDraw) {
				switch(msg.Msg) {
					case (int)WindowsMessage.SETFOCUS:
					case (int)WindowsMessage.KILLFOCUS:
					case (int)WindowsMessage.BM_SETSTATE:
					case (int)WindowsMessage.MOUSEMOVE:
					case (int)WindowsMessage.LBUTTONDOWN:
					case (int)WindowsMessage.LBUTTONUP:
					case (int)WindowsMessage.LBUTTONDBLCLK:
					case (int)WindowsMessage.MOUSELEAVE:
						base.ProcessMessage(ref msg);
						return;
				}
			}
			switch(msg.Msg) {
				case (int)WindowsMessage.PAINT:
					this.WindowsMessage_WM_PAINT(ref msg); break;
				case (int)WindowsMessage.PRINTCLIENT:
					this.WindowsMessage_WM_PRINTCLIENT(ref msg); break;
				case (int)WindowsMessage.ERASEBKGND:
					this.WindowsMessage_WM_ERASEBKGND(ref msg); break;
				case (int)WindowsMessage.SETFOCUS:
					this.WindowsMessage_WM_SETFOCUS(ref msg); break;
				case (int)WindowsMessage.KILLFOCUS:
					this.WindowsMessage_WM_KILLFOCUS(ref msg); break;
				case (int)WindowsMessage.MOVE:
					this.WindowsMessage_WM_MOVE(ref msg); break;
				case (int)WindowsMessage.ENABLE:
					this.WindowsMessage_WM_ENABLE(ref msg); break;
				case (int)WindowsMessage.MOUSEMOVE:
					this.WindowsMessage_WM_MOUSEMOVE(ref msg); break;
				case (int)WindowsMessage.MOUSELEAVE:
					this.WindowsMessage_WM_MOUSELEAVE(ref msg); break;
				case (int)WindowsMessage.UPDATEUISTATE:
					this.WindowsMessage_WM_UPDATEUISTATE(ref msg); break;
				case (int)WindowsMessage.LBUTTONUP:
					this.WindowsMessage_WM_LBUTTONUP(ref msg); break;
				case (int)WindowsMessage.LBUTTONDOWN:
					this.WindowsMessage_WM_LBUTTONDOWN(ref msg); break;
				case (int)WindowsMessage.LBUTTONDBLCLK:
					this.WindowsMessage_WM_LBUTTONDOWN(ref msg); break;
				case (int)Functionality.MT_WM_SETDEFAULT:
					this.Functionality_MT_WM_SETDEFAULT(ref msg); break;
				default:
					base.ProcessMessage(ref msg);
					break;
			}
		}

		#region Message Handlers

		/// <summary>
		/// Handles the <see cref="WindowsMessage.PAINT"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_PAINT(ref Message msg) {
			// Flat-style buttons are drawn by the control itself; only the palette pass runs on
			// top.
			if (this.UsesFlatStyle()) {
				this.PaintPalette(ref msg);
			}
			else if (msg.WParam != IntPtr.Zero) {
				this.RepaintBackground(msg.WParam);
			}
			else {
				// Create a new device context.
				UnsafeNativeMethods.PAINTSTRUCT defaultDc;
				IntPtr deviceContext = UnsafeNativeMethods.BeginPaint(msg.HWnd, out defaultDc);

				// Render the button on it.
				DisplayObject bounds = JJCommon.CreateRectangle(defaultDc.rcPaint);

				if (bounds.IsValid) {
					DisplayObject displayObject = JJCommon.GetWindowBounds(msg.HWnd);
					MemoryDisplayObject canvas = this.bap.CreateGraphics(displayObject.Size);
					canvas.AttachClippingArea(bounds);
					this.OnDrawBackground(canvas, displayObject, bounds);
					canvas.CopyTo(deviceContext, bounds);
				}

				UnsafeNativeMethods.EndPaint(msg.HWnd, ref defaultDc);

				if (this.PaintListener != null) {
					this.PaintListener.Notify(bounds);
				}

				// Repaint the background in case there's a palette.
				if (this.MustPaintPalette) {
					this.PaintPalette(ref msg);
				}
			}

			// Specify to Windows that we handled the message.
			msg.Result = IntPtr.Zero;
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
		/// Handles the <see cref="WindowsMessage.ERASEBKGND"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_ERASEBKGND(ref Message msg) {
			// Specify to Windows that we handled the message.
			msg.Result = new IntPtr(1);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.UPDATEUISTATE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_UPDATEUISTATE(ref Message msg) {
			int action = JJCommon.LowWord(msg.WParam), flags = JJCommon.HighWord(msg.WParam);

			// Saves the flags for the keyboard cues (UIS_SET / UIS_CLEAR).
			if (action == 1) {
				if ((flags & 2) != 0) {
					this.hideAccelerators = true;
				}
				if ((flags & 1) != 0) {
					this.hideFocus = true;
				}
			}
			else if (action == 2) {
				if ((flags & 2) != 0) {
					this.hideAccelerators = false;
				}
				if ((flags & 1) != 0) {
					this.hideFocus = false;
				}
			}

			// Request the message from the original control.
			base.ProcessMessage(ref msg);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.ENABLE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_ENABLE(ref Message msg) {
			base.ProcessMessage(ref msg);
			this.Repaint();
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.SETFOCUS"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_SETFOCUS(ref Message msg) {
			// Request the message from the original control.
			base.ProcessMessage(ref msg);

			this.focused = true;
			// When focus cues are shown the base painting covers the change; otherwise a repaint
			// is forced.
			if (this.hideFocus) {
				this.Repaint();
			}
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.KILLFOCUS"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_KILLFOCUS(ref Message msg) {
			// Request the message from the original control.
			base.ProcessMessage(ref msg);

			this.focused = false;
			this.RegenerateNonClientArea();
			if (this.hideFocus) {
				this.Repaint();
			}
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.MOVE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_MOVE(ref Message msg) {
			base.ProcessMessage(ref msg);
			if (this.bap.RepaintOnMove) {
				this.RegenerateNonClientArea();
			}
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.LBUTTONDBLCLK"/> and <see cref="WindowsMessage.LBUTTONDOWN"/> messages.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_LBUTTONDOWN(ref Message msg) {
			// The state is set and a repaint requested before the base processor runs, which may
			// raise the click.
			this.entState |= EntityState.Pressed;
			this.RegenerateNonClientArea();
			base.ProcessMessage(ref msg);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.LBUTTONUP"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_LBUTTONUP(ref Message msg) {
			this.entState &= ~EntityState.Pressed;
			this.RegenerateNonClientArea();
			base.ProcessMessage(ref msg);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.MOUSEMOVE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_MOUSEMOVE(ref Message msg) {
			base.ProcessMessage(ref msg);

			// The mouse has just entered the control.
			if (this.entState == EntityState.Normal) {
				this.entState = EntityState.Hot;
				// MK_LBUTTON
				if ((JJCommon.ToInt32(msg.WParam) & 1) != 0) {
					this.entState |= EntityState.Pressed;
				}
				this.RegenerateNonClientArea();
			}

			// Request a notification when the mouse leaves the control.
			if (!this.tracking) {
				this.TrackMouseEvent(2u);
				this.tracking = true;
			}
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.MOUSELEAVE"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_MOUSELEAVE(ref Message msg) {
			base.ProcessMessage(ref msg);
			this.entState = EntityState.Normal;
			this.tracking = false;
			this.RegenerateNonClientArea();
		}

		/// <summary>
		/// Custom handler that marks the button as the default one.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void Functionality_MT_WM_SETDEFAULT(ref Message msg) {
			this.defaultRequested = true;
		}
		#endregion

		protected override void DisposeVariables(Boolean release) {
			if (release) {
				if (base.IsDisposed == false) {
					if (this.font != null) {
						this.font.Dispose();
					}
					this.b.FontChanged -= new EventHandler(this.b_FontChanged);
					this.b.ParentChanged -= new EventHandler(this.Control_ParentChanged);
					this.bap = null;
					this.font = null;
					this.hit = null;
					this.ctlExtra = null;
					this.b = null;
				}
			}
			base.DisposeVariables(release);
		}
		/// <summary>
		/// Handles the Parent Changed event of the button.
		/// Just set the default form to null, and re-render.
		/// </summary>
		private void Control_ParentChanged(object sender, EventArgs e) {
			this.hit = null;
			this.Repaint();
		}
		private void b_FontChanged(object sender, EventArgs e) {
			if (this.font != null) {
				this.font.Dispose();
				this.font = null;
			}

			// If this.b has a custom font
			if (this.b.Font != Control.DefaultFont) {
				// Derivate a new font.
				this.font = new DisplayFont(this.b.Font);
			}
		}
		/// <summary>
		/// Repaints the whole button on the device context specified.
		/// </summary>
		/// <param name="deviceContext">The target device context.</param>
		private void RepaintBackground(IntPtr deviceContext) {
			DisplayObject displayObject = JJCommon.GetWindowBounds(this.Handle);
			MemoryDisplayObject canvas = this.bap.CreateGraphics(displayObject.Size);
			this.OnDrawBackground(canvas, displayObject, displayObject);
			canvas.CopyTo(deviceContext, displayObject);
		}
		/// <summary>
		/// Draws the background, image, text and focus cue of the button.
		/// </summary>
		private void OnDrawBackground(MemoryDisplayObject canvas, DisplayObject bounds, DisplayObject clipBounds) {
			// Determine the button state.
			ButtonDrawState state;
			if (!this.b.Enabled) {
				state = ButtonDrawState.Disabled;
			}
			else if ((this.entState & EntityState.Pressed) != 0) {
				state = ButtonDrawState.Pressed;
			}
			else if ((this.entState & EntityState.Hot) != 0) {
				state = ButtonDrawState.Hot;
			}
			else if (this.IsDefaultButton()) {
				state = ButtonDrawState.Default;
			}
			else {
				state = ButtonDrawState.Normal;
			}

			// Determine the system color.
			VisualState backColor = new VisualState(this.b.BackColor);

			// If the color is transparent or the default one, paint the container behind the button.
			if (backColor.IsAlpha || backColor.SysColor == KnownColor.Control) {
				Control container = this.b.Parent;

				// Check if the parenting canvas has been set.
				if (this.ctlExtra != null && this.ctlExtra.IsHandleCreated && UnsafeNativeMethods.IsWindowVisible(this.ctlExtra.Handle)) {
					container = this.ctlExtra;
				}

				this.DrawContainerBackground(canvas, container, bounds, clipBounds);
			}
			else if (backColor.IsSystem) {
				canvas.FillRectangle(clipBounds, ((IColorProvider)this.bap).GetExtendedColor(backColor.SysColor));
			}
			else {
				canvas.FillRectangle(clipBounds, backColor);
			}

			this.bap.DrawBackground(canvas, bounds, state);

			// If the BackgroundImage property is present, enqueue it.
			if (this.b.BackgroundImage != null) {
				this.OnDrawBackgroundImage(canvas, bounds, clipBounds, DisplayPoint.Empty);
			}

			// Apply the padding.
			Padding padding = this.b.Padding;
			// Padding.All is -1 when the sides differ, so uneven padding uses the per-side
			// overload.
			if (padding.All != 0) {
				if (padding.All > 0) {
					bounds.Deflate(padding.All);
				}
				else {
					bounds.Deflate(padding.Left, padding.Top, padding.Right, padding.Bottom);
				}
			}

			// DT_EDITCONTROL | DT_WORDBREAK
			uint format = 8208u;
			if (this.b.AutoEllipsis) {
				// DT_END_ELLIPSIS
				format |= 32768u;
			}
			if (!this.b.UseMnemonic) {
				// DT_NOPREFIX
				format |= 2048u;
			}
			else if (!this.ownerDraw) {
				// DT_HIDEPREFIX
				format |= (uint)(!this.ShowKeyboardCues() ? 1048576 : 0);
			}

			DisplayObject textBounds = bounds;
			if (this.b.Image != null) {
				// The image call gives alignment flags and narrows textBounds to the room left
				// next to the image.
				format |= this.bap.DrawImage(canvas, this.b.Image, DisplayObject.ToRectangle(bounds), this.b.ImageAlign, this.b.Text, this.font, this.b.TextAlign, ref textBounds, this.b.TextImageRelation, !(state == ButtonDrawState.Disabled));
			}
			else {
				format |= DrawTextFormat.FromAlignment(this.b.TextAlign);
			}

			VisualState foreColor = new VisualState(this.b.ForeColor);
			this.bap.DrawText(canvas, this.b.Text, textBounds, this.font, format, foreColor, state);

			if (this.focused && !this.hideFocus) {
				this.bap.DrawFocusRectangle(canvas, this.b.Text, textBounds, this.font, format);
			}
		}
		/// <summary>
		/// Requests for the metrics of the button to be recreated.
		/// </summary>
		protected override void OnAfterSkinChanged(IntPtr Parent) {
			base.OnAfterSkinChanged(Parent);

			// Fonts are disposed before a skin change, so one is built again here.
			if (this.b.Font != Control.DefaultFont) {
				// Derivate a new font.
				this.font = new DisplayFont(this.b.Font);
			}

			this.focused = this.b.Focused;
			this.ApplyFlatColors();
			this.RegenerateNonClientArea();
		}
		/// <summary>
		/// Restores the variable metrics of the object.
		/// </summary>
		/// <param name="A">Parenting form</param>
		protected override void OnBeforeSkinChanged(IntPtr A) {
			base.OnBeforeSkinChanged(A);
			if (this.font != null) {
				this.font.Dispose();
				this.font = null;
			}

			this.RestoreFlatColors();
			this.RegenerateNonClientArea();
		}
		/// <summary>
		/// Determines whether the keyboard accelerators have to be shown.
		/// </summary>
		private Boolean ShowKeyboardCues() {
			// Only the first call checks the system; later calls use the flag kept up to date by
			// WM_UPDATEUISTATE.
			if (!this.uiStateQueried) {
				if (SystemInformation.MenuAccessKeysUnderlined) {
					this.hideAccelerators = false;
					this.hideFocus = false;
					this.uiStateQueried = true;
					return true;
				}
				// 2u is GA_ROOT; the top-level window is asked, with a posted message, to init UI
				// state for both cues.
				IntPtr root = UnsafeNativeMethods.GetAncestor(this.Handle, 2u);
				this.uiStateQueried = true;
				UnsafeNativeMethods.PostMessage(root, (uint)WindowsMessage.CHANGEUISTATE, JJCommon.MakeInteger(1, 3), IntPtr.Zero);
			}
			return !this.hideAccelerators;
		}
		private Boolean IsDefaultButton() {
			// A focused button is drawn as default, just as one marked default by request.
			if (this.focused || this.defaultRequested) {
				return true;
			}
			if (this.hit == null) {
				this.hit = this.b.FindForm();
			}
			if (this.hit != null) {
				// The form's accept button looks default only while no other button is active.
				if (this.hit.AcceptButton == this.b && !(this.hit.ActiveControl is Button)) {
					return true;
				}
				return false;
			}
			return false;
		}
		private Boolean UsesFlatStyle() {
			// FlatStyle values below Standard are Flat and Popup.
			return this.bap.AllowCustomDraw && this.b.FlatStyle < FlatStyle.Standard;
		}
		/// <summary>
		/// Replaces the system colors of the flat appearance with the skin colors.
		/// </summary>
		private void ApplyFlatColors() {
			if (this.UsesFlatStyle() && this.bap.autoHighlight) {
				// Save the colors so that they can be restored later.
				this.preserveBorderColor = this.b.FlatAppearance.BorderColor;
				this.preserveDownColor = this.b.FlatAppearance.MouseDownBackColor;
				this.preserveOverlayColor = this.b.FlatAppearance.MouseOverBackColor;

				// Only system colors are swapped for skin colors; custom colors set by the user
				// are left as they are.
				if (this.preserveBorderColor.IsSystemColor) {
					this.b.FlatAppearance.BorderColor = ((IColorProvider)this.bap).GetSystemColor(this.preserveBorderColor.ToKnownColor()).ToColor();
				}
				if (this.preserveDownColor.IsSystemColor) {
					this.b.FlatAppearance.MouseDownBackColor = ((IColorProvider)this.bap).GetSystemColor(this.preserveDownColor.ToKnownColor()).ToColor();
				}
				if (this.preserveOverlayColor.IsSystemColor) {
					this.b.FlatAppearance.MouseOverBackColor = ((IColorProvider)this.bap).GetSystemColor(this.preserveOverlayColor.ToKnownColor()).ToColor();
				}
			}
		}
		/// <summary>
		/// Restores the original colors of the flat appearance.
		/// </summary>
		private void RestoreFlatColors() {
			// The same condition as in the apply step must still hold; if the style changed in
			// between, the saved colors are not put back.
			if (this.UsesFlatStyle() && this.bap.autoHighlight) {
				this.b.FlatAppearance.BorderColor = this.preserveBorderColor;
				this.b.FlatAppearance.MouseDownBackColor = this.preserveDownColor;
				this.b.FlatAppearance.MouseOverBackColor = this.preserveOverlayColor;
			}
		}
	}
}
