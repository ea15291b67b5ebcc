/*
 * Replaces a WinForms CheckBox's painting and mouse, focus and UI-state handling with drawing
 * through the renderer in `renderer`. QJ sends each message to a Wm* handler. Those handlers keep
 * `buttonState`, `focused` and the two hide flags up to date. PaintCheckBox reads that state to
 * pick a PK glyph state, then lays out and draws the background, glyph, image, text and focus cue.
 * UJ and VJ set up and tear down the per-handle font and the swapped FlatAppearance colors as the
 * handle comes and goes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A {
	internal sealed class RN : L, R {

		private const Int32 TextMargin = 2;
		private const Int32 TopAlignOffset = 3;
		private const Int32 GlyphSpacing = 4;

		private const Int32 WM_MOVE = 0x0003;
		private const Int32 WM_SETFOCUS = 0x0007;
		private const Int32 WM_KILLFOCUS = 0x0008;
		private const Int32 WM_ENABLE = 0x000A;
		private const Int32 WM_PAINT = 0x000F;
		private const Int32 WM_ERASEBKGND = 0x0014;
		private const Int32 BM_SETSTATE = 0x00F3;
		private const Int32 WM_UPDATEUISTATE = 0x0128;
		private const Int32 WM_MOUSEMOVE = 0x0200;
		private const Int32 WM_LBUTTONDOWN = 0x0201;
		private const Int32 WM_LBUTTONUP = 0x0202;
		private const Int32 WM_LBUTTONDBLCLK = 0x0203;
		private const Int32 WM_MOUSELEAVE = 0x02A3;
		private const Int32 WM_PRINTCLIENT = 0x0318;

		private const UInt32 WM_CHANGEUISTATE = 0x0127;
		private const UInt32 GA_ROOT = 2;

		private const Int32 UIS_SET = 1;
		private const Int32 UIS_CLEAR = 2;
		private const Int32 UISF_HIDEFOCUS = 1;
		private const Int32 UISF_HIDEACCEL = 2;

		private const UInt32 DT_WORDBREAK = 0x00000010;
		private const UInt32 DT_NOPREFIX = 0x00000800;
		private const UInt32 DT_EDITCONTROL = 0x00002000;
		private const UInt32 DT_END_ELLIPSIS = 0x00008000;
		private const UInt32 DT_HIDEPREFIX = 0x00100000;

		private CheckBox checkBox;
		private Control backgroundSource;
		private I renderer;
		/// <summary>
		/// Holds LG bits. LG.C is set while the left button or BM_SETSTATE holds the button down,
		/// and LG.B while the mouse is over it. PaintCheckBox turns these bits into a PK state.
		/// </summary>
		private LG buttonState;
		/// <summary>
		/// Stays null when the CheckBox uses Control.DefaultFont. The null is then passed on to the
		/// renderer's text calls.
		/// </summary>
		private FJ textFont;
		/// <summary>
		/// These four hold the FlatAppearance colors saved by ApplySkinFlatColors, so
		/// RestoreFlatColors can put them back.
		/// </summary>
		private Color savedBorderColor;
		private Color savedMouseDownBackColor;
		private Color savedMouseOverBackColor;
		private Color savedCheckedBackColor;
		private Boolean focused;
		private Boolean hideAccelerators;
		private Boolean uiStateInitialized;
		private Boolean hideFocus;
		private Boolean mouseTracking;

		/// <summary>
		/// Starts with accelerators hidden and the focus cue shown, until ShowAccelerators or
		/// WM_UPDATEUISTATE changes them.
		/// </summary>
		public RN(CheckBox checkBox) : base(checkBox) {

			this.hideAccelerators = true;
			this.hideFocus = false;

			this.checkBox = checkBox;
			this.checkBox.FontChanged += this.OnFontChanged;

		}

		protected override void QJ(ref Message m) {

			// While MJ holds, these ten input, focus and state messages bypass the handlers below
			// and go to PL. Other messages still use the switch that follows.
			if (this.MJ) {
				switch (m.Msg) {
		
				case WM_SETFOCUS:
	
				case WM_KILLFOCUS:

				case WM_ENABLE:

				case BM_SETSTATE:

				case WM_UPDATEUISTATE:

				case WM_MOUSEMOVE:

				case WM_LBUTTONDOWN:

				case WM_LBUTTONUP:

				case WM_LBUTTONDBLCLK:

				case WM_MOUSELEAVE:
	
					this.PL(ref m);
					return;	
				}
			}

			switch (m.Msg) {

			case WM_PAINT:
				this.WmPaint(ref m);
				return;

			case WM_ERASEBKGND:
				this.WmEraseBackground(ref m);
				return;

			case WM_PRINTCLIENT:
				this.WmPrintClient(ref m);
				return;
				
			case WM_MOVE:
				this.WmMove(ref m);
				return;

			case WM_ENABLE:
				this.WmEnable(ref m);
				return;

			case WM_MOUSEMOVE:
				this.WmMouseMove(ref m);
				return;

			case WM_MOUSELEAVE:
				this.WmMouseLeave(ref m);
				return;

			case WM_SETFOCUS:
				this.WmSetFocus(ref m);
				return;

			case WM_KILLFOCUS:
				this.WmKillFocus(ref m);
				return;

			case WM_UPDATEUISTATE:
				this.WmUpdateUIState(ref m);
				return;

			case WM_LBUTTONUP:
				this.WmLButtonUp(ref m);
				return;

			case WM_LBUTTONDOWN:
				this.WmLButtonDown(ref m);
				return;

			// A double click goes through the same path as a button press, so fast repeat clicks
			// still set LG.C.
			case WM_LBUTTONDBLCLK:
				this.WmLButtonDown(ref m);
				return;

			case BM_SETSTATE:
				this.WmSetState(ref m);
				return;

			default:
				base.QJ(ref m);
				return;
			}

		}

		/// <summary>
		/// Flat-style boxes are left to PL. A WM_PAINT that carries a DC in wParam is drawn
		/// straight into that DC. Otherwise the area from the paint data is composed off-screen and
		/// copied to the window.
		/// </summary>
		private void WmPaint(ref Message m) {

			if (this.IsFlat()) {

				this.PL(ref m);

			}
			else {

				if (m.WParam != IntPtr.Zero) {

					this.PaintTo(m.WParam);

				}
				else {

					// When FM holds, PL runs before this handler draws over the same area.
					if (this.FM) {

						this.PL(ref m);

					}

					CD.KC paint;

					IntPtr hdc = CD.A(m.HWnd, out paint);

					DJ clip = global::A.J.M(paint.fr);

					if (clip.J) {

						DJ bounds = global::A.J.Y(m.HWnd);

						QJ canvas = this.renderer.IB(bounds.SB);

						// Limits drawing to the update area. For example, a 10x10 invalid corner
						// of a 100x20 box repaints only that corner.
						canvas.BB(clip);

						this.PaintCheckBox(canvas, bounds, clip);

						canvas.XB(hdc, clip);

					}

					// Runs whether or not anything was drawn, so each CD.A above is always paired
					// with this call.
					CD.yq(m.HWnd, ref paint);

					if (this.CM != null) {
						this.CM.G(clip);
					}

				}

			}

			m.Result = IntPtr.Zero;

		}

		/// <summary>
		/// Draws the whole client area into a caller-supplied DC. The clip is the full bounds,
		/// because no update region comes with it.
		/// </summary>
		private void PaintTo(IntPtr hdc) {

			DJ bounds = global::A.J.Y(this.OJ);

			QJ canvas = this.renderer.IB(bounds.SB);

			this.PaintCheckBox(canvas, bounds, bounds);

			canvas.XB(hdc, bounds);

		}

		private void WmPrintClient(ref Message m) {

			IntPtr hdc = m.WParam;

			if (hdc != IntPtr.Zero) {
				this.PaintTo(hdc);
			}

			m.Result = IntPtr.Zero;

		}

		/// <summary>
		/// Returning nonzero tells Windows the background is already erased. WmPaint fills every
		/// pixel itself, so erasing first would only flicker.
		/// </summary>
		private void WmEraseBackground(ref Message m) {

			m.Result = new IntPtr(1);

		}

		private void WmUpdateUIState(ref Message m) {

			// Splits wParam into the UIS_* action and the UISF_* flags. Actions other than UIS_SET
			// and UIS_CLEAR leave both hide flags unchanged.
			Int32 action = global::A.J.K(m.WParam);

			Int32 flags = global::A.J.L(m.WParam);

			if (action == UIS_SET) {

				if ((flags & UISF_HIDEACCEL) != 0) {
					this.hideAccelerators = true;
				}

				if ((flags & UISF_HIDEFOCUS) != 0) {
					this.hideFocus = true;
				}

			}
			else if (action == UIS_CLEAR) {

				if ((flags & UISF_HIDEACCEL) != 0) {
					this.hideAccelerators = false;
				}

				if ((flags & UISF_HIDEFOCUS) != 0) {
					this.hideFocus = false;
				}

			}

			base.QJ(ref m);

		}

		private void WmEnable(ref Message m) {

			base.QJ(ref m);

			this.ZJ();

		}

		private void WmSetState(ref Message m) {

			base.QJ(ref m);

			// A wParam of 1 sets the LG.C bit, and any other value clears it. ZJ then refreshes
			// the drawing.
			if (global::A.J.p(m.WParam) == 1) {
				this.buttonState |= LG.C;
			}
			else {
				this.buttonState &= ~LG.C;
			}

			this.ZJ();

		}

		private void WmMove(ref Message m) {

			base.QJ(ref m);

			this.YJ();

		}

		private void WmSetFocus(ref Message m) {

			base.QJ(ref m);

			this.focused = true;

		}

		private void WmKillFocus(ref Message m) {

			base.QJ(ref m);

			this.focused = false;

		}

		private void WmMouseMove(ref Message m) {
			
			base.QJ(ref m);

			// Hover state is only entered from an empty state. If the left button (low bit of
			// wParam) is already held when the pointer enters, LG.C is set as well.
			if (this.buttonState == 0) {

				this.buttonState = LG.B;

				if ((global::A.J.p(m.WParam) & 1) != 0) {

					this.buttonState |= LG.C;

				}

				this.YJ();

			}

			// VL is called once per hover. WmMouseLeave clears mouseTracking, so the next move
			// after leaving calls it again.
			if (!this.mouseTracking) {

				this.VL(2U);

				this.mouseTracking = true;

			}

		}

		private void WmLButtonDown(ref Message m) {

			// The bit is set and YJ called before base.QJ, so the new state is in place before the
			// base handler sees the press.
			this.buttonState |= LG.C;

			this.YJ();

			base.QJ(ref m);

		}

		private void WmLButtonUp(ref Message m) {

			this.buttonState &= ~LG.C;

			this.YJ();

			base.QJ(ref m);

		}

		private void WmMouseLeave(ref Message m) {
			
			base.QJ(ref m);

			// Drops both hover and pressed bits, so a press that leaves the box no longer draws as
			// pressed.
			this.buttonState = LG.A;

			this.mouseTracking = false;

			this.YJ();

		}

		public override Object GJ {
			get { return this.renderer; }
			set {
				this.renderer = (I)value;
				base.GJ = value;
			}
		}

		public override void FJ() {

			base.FJ();

			if (this.HJ) {
				this.ApplySkinFlatColors();
			}

		}

		/// <summary>
		/// Lets another Control stand in for the Parent when the background is painted.
		/// PaintCheckBox uses it only while its handle exists and CD.zb accepts that handle.
		/// </summary>
		Control R.AK {
			get { return this.backgroundSource; }
			set { this.backgroundSource = value; }
		}

		protected override void RJ(Boolean disposing) {

			// Runs once: the KJ check keeps a second dispose from unhooking the event or disposing
			// the font again.
			if (disposing && !this.KJ) {
	
				this.checkBox.FontChanged -= this.OnFontChanged;

				if (this.textFont != null) {
					this.textFont.Dispose();
				}
				
				this.renderer     = null;
				this.checkBox     = null;
				this.backgroundSource = null;

			}

			base.RJ(disposing);
		
		}

		private void PaintCheckBox(QJ canvas, DJ bounds, DJ clip) {
			
			PK state;

			// Priority is disabled, then pressed, then hover, then normal. Adding 4 selects the
			// checked variant and 8 the indeterminate one. For example, a hovered, checked box
			// gets PK.B + 4.
			if (!this.checkBox.Enabled) {
				state = PK.D;
			}
			else if ((this.buttonState & LG.C) != 0) {
				state = PK.C;
			}
			else if ((this.buttonState & LG.B) != 0) {
				state = PK.B;
			}
			else {
				state = PK.A;
			}

			if (this.checkBox.CheckState == CheckState.Checked) {
				state += 4;
			}
			else if (this.checkBox.CheckState == CheckState.Indeterminate) {
				state += 8;
			}

			TI backColor = new TI(this.checkBox.BackColor);

			// Transparent-style and default Control colors show the parent's background instead of
			// a flat fill.
			if (backColor.Y || backColor.GB == KnownColor.Control) {

				Control parent = this.checkBox.Parent;

				if (this.backgroundSource != null && this.backgroundSource.IsHandleCreated && CD.zb(this.backgroundSource.Handle)) {
					parent = this.backgroundSource;
				}

				this.ZL(canvas, parent, bounds, clip);

			}
			else if (backColor.FB) {
				// Other known colors are mapped through the renderer's KB, so they follow the
				// skin.
				canvas.NB(clip, ((D)this.renderer).KB(backColor.GB));
			}
			else {
				canvas.NB(clip, backColor);
			}

			if (this.checkBox.BackgroundImage != null) {
				this.AM(canvas, bounds, clip, global::A.EJ.J);
			}

			DJ content = bounds;

			Padding padding = this.checkBox.Padding;

			// Padding.All is -1 when the sides differ, so the second branch applies per side. For
			// example, Padding(2,0,2,0) insets only left and right by 2.
			if (padding.All != 0) {

				if (padding.All > 0) {
					content.Q(padding.All);
				}
				else {
					content.Q(padding.Left, padding.Top, padding.Right, padding.Bottom);
				}

			}

			DJ layout = content;

			UInt32 format = DT_WORDBREAK | DT_EDITCONTROL;

			if (this.checkBox.AutoEllipsis) {
				format |= DT_END_ELLIPSIS;
			}

			// With mnemonics off, '&' is drawn literally. With them on and MJ not set, underlines
			// are hidden unless ShowAccelerators reports otherwise.
			if (!this.checkBox.UseMnemonic) {
				format |= DT_NOPREFIX;
			}
			else if (!this.MJ) {
				format |= this.ShowAccelerators() ? 0 : DT_HIDEPREFIX;
			}

			ContentAlignment checkAlign = this.checkBox.CheckAlign;

			ContentAlignment textAlign = this.checkBox.TextAlign;

			// Reserves room for the glyph beside the text. If QC.Width were 13, a left-aligned
			// glyph would push layout.IB in by 17. MiddleCenter reserves nothing.
			if (this.checkBox.Appearance == Appearance.Normal) {

				switch (checkAlign) {

				case ContentAlignment.TopLeft:

				case ContentAlignment.MiddleLeft:

				case ContentAlignment.BottomLeft:
					layout.IB = layout.IB + (this.renderer.QC.Width + GlyphSpacing);
					break;

				case ContentAlignment.TopRight:

				case ContentAlignment.MiddleRight:

				case ContentAlignment.BottomRight:
					layout.LB = layout.LB - (this.renderer.QC.Width + GlyphSpacing);
					break;

				case ContentAlignment.TopCenter:
					layout.KB = layout.KB + (this.renderer.QC.Height + GlyphSpacing);
					break;

				case ContentAlignment.BottomCenter:
					layout.MB = layout.MB - (this.renderer.QC.Height + GlyphSpacing);
					break;

				}

			}

			TI foreColor = new TI(this.checkBox.ForeColor);

			DJ textRect = layout;

			if (this.checkBox.Appearance == Appearance.Normal) {

				// content is changed after layout was copied from it, so this 3-pixel drop moves
				// only the glyph, not the text.
				if (checkAlign == ContentAlignment.TopLeft && textAlign == ContentAlignment.TopLeft) {
					content.KB += TopAlignOffset;
				}
				else if (checkAlign == ContentAlignment.TopRight && textAlign == ContentAlignment.TopRight) {
					content.KB += TopAlignOffset;
				}

				this.renderer.MC(canvas, content, checkAlign, state);

			}
			else {
				this.renderer.WB(canvas, bounds, state);
			}

			if (this.checkBox.Image != null) {
				// OC draws the image and returns extra format flags. It also narrows textRect
				// through the ref argument.
				format |= this.renderer.OC(canvas, this.checkBox.Image, DJ.H(layout), this.checkBox.ImageAlign, this.checkBox.Text, this.textFont, textAlign, ref textRect, this.checkBox.TextImageRelation, this.checkBox.Enabled);
			}
			else {
				format |= ND.K(textAlign);
			}

			// Text edges that touch or pass the outer bounds are pulled in by TextMargin. For
			// example, textRect.IB equal to bounds.IB becomes bounds.IB + 2.
			if (textRect.IB <= bounds.IB) {
				textRect.IB += TextMargin;
			}

			if (textRect.LB >= bounds.LB) {
				textRect.LB -= TextMargin;
			}

			if (textRect.KB <= bounds.KB) {
				textRect.KB += TextMargin;
			}

			if (textRect.MB >= bounds.MB) {
				textRect.MB -= TextMargin;
			}

			this.renderer.NC(canvas, this.checkBox.Text, textRect, this.textFont, format, foreColor, state);

			// The focus cue uses the same rectangle and format as the text, and is skipped while
			// UISF_HIDEFOCUS is in effect.
			if (this.focused && !this.hideFocus) {
				this.renderer.PC(canvas, this.checkBox.Text, textRect, this.textFont, format);
			}

		}

		private void OnFontChanged(Object sender, EventArgs e) {

			if (this.textFont != null) {

				this.textFont.Dispose();

				this.textFont = null;

			}

			// A new wrapper is made only for a non-default font. The old one is always disposed
			// first, so at most one is held.
			if (this.checkBox.Font != Control.DefaultFont) {
				this.textFont = new FJ(this.checkBox.Font);
			}

		}

		/// <summary>
		/// On the first call only, either adopts the system setting that underlines access keys, or
		/// asks the root window (CD.E with GA_ROOT) via CD.za to hide focus and accelerators. Later
		/// calls just read hideAccelerators.
		/// </summary>
		private Boolean ShowAccelerators() {
			
			if (!this.uiStateInitialized) {

				if (SystemInformation.MenuAccessKeysUnderlined) {

					this.hideAccelerators = false;

					this.hideFocus = false;

					this.uiStateInitialized = true;

					return true;

				}

				IntPtr root = CD.E(this.OJ, GA_ROOT);

				// Set before the CD.za call, so any call made while that message is handled skips
				// this block.
				this.uiStateInitialized = true;

				CD.za(root, WM_CHANGEUISTATE, global::A.J.I(UIS_SET, UISF_HIDEFOCUS | UISF_HIDEACCEL), IntPtr.Zero);

			}

			return !this.hideAccelerators;

		}

		private Boolean IsFlat() {
			// FlatStyle values below Standard are Flat and Popup. This holds only while the
			// renderer's OB is also true.
			return this.renderer.OB && this.checkBox.FlatStyle < FlatStyle.Standard;
		}

		protected override void UJ(IntPtr handle) {

			base.UJ(handle);

			// Builds the font wrapper, reads the current focus and swaps in skin colors each time
			// a handle is created. VJ undoes these steps.
			if (this.checkBox.Font != Control.DefaultFont) {
				this.textFont = new FJ(this.checkBox.Font);
			}

			this.focused = this.checkBox.Focused;

			this.ApplySkinFlatColors();

			this.YJ();

		}

		protected override void VJ(IntPtr handle) {

			base.VJ(handle);

			if (this.textFont != null) {

				this.textFont.Dispose();

				this.textFont = null;

			}

			this.RestoreFlatColors();

			this.YJ();

		}

		private void ApplySkinFlatColors() {

			if (this.IsFlat() && this.renderer.TB) {

				// All four colors are saved. Only system colors are replaced, with the renderer's
				// JB value for the same KnownColor, so custom colors stay as set.
				this.savedBorderColor = this.checkBox.FlatAppearance.BorderColor;
				this.savedCheckedBackColor = this.checkBox.FlatAppearance.CheckedBackColor;
				this.savedMouseDownBackColor = this.checkBox.FlatAppearance.MouseDownBackColor;
				this.savedMouseOverBackColor = this.checkBox.FlatAppearance.MouseOverBackColor;
	
				if (this.savedBorderColor.IsSystemColor) {
					this.checkBox.FlatAppearance.BorderColor = ((D)this.renderer).JB(this.savedBorderColor.ToKnownColor()).V();
				}

				if (this.savedCheckedBackColor.IsSystemColor) {
					this.checkBox.FlatAppearance.CheckedBackColor = ((D)this.renderer).JB(this.savedCheckedBackColor.ToKnownColor()).V();
				}

				if (this.savedMouseDownBackColor.IsSystemColor) {
					this.checkBox.FlatAppearance.MouseDownBackColor = ((D)this.renderer).JB(this.savedMouseDownBackColor.ToKnownColor()).V();
				}

				if (this.savedMouseOverBackColor.IsSystemColor) {
					this.checkBox.FlatAppearance.MouseOverBackColor = ((D)this.renderer).JB(this.savedMouseOverBackColor.ToKnownColor()).V();
				}

			}

		}

		private void RestoreFlatColors() {

			// Uses the same condition as ApplySkinFlatColors, and writes back all four saved
			// values.
			if (this.IsFlat() && this.renderer.TB) {

				this.checkBox.FlatAppearance.BorderColor = this.savedBorderColor;
				this.checkBox.FlatAppearance.CheckedBackColor = this.savedCheckedBackColor;
				this.checkBox.FlatAppearance.MouseDownBackColor = this.savedMouseDownBackColor;
				this.checkBox.FlatAppearance.MouseOverBackColor = this.savedMouseOverBackColor;

			}

		}

	}

}
