/*
 * Subclasses a WinForms ComboBox window and repaints its frame, its drop-down button and, for
 * DropDownList, the selected text through the renderer held in GJ. QJ intercepts window messages.
 * Size, paint, print-client, colour and mouse messages go to handlers, and two private message
 * numbers, 14600 issued from UJ and 14601, locate the child edit and list windows and raise FC for
 * each handle found. Mouse handlers keep mouseState flags and hotPart so that RedrawPart redraws
 * only the part under the cursor, while the colour handlers pick text and background colours from
 * the renderer. While MJ is set, focus and mouse messages bypass this handling.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
	/// <summary>
	/// Bound to one ComboBox until RJ unhooks FontChanged and nulls comboBox.
	/// </summary>
	internal sealed class NF : L, JB
	{
		private System.Windows.Forms.ComboBox comboBox = null;

		private RE renderer = null;

		/// <summary>
		/// Brush cached by DQ for custom background colours, replaced when the colour changes and
		/// disposed in RJ.
		/// </summary>
		private GJ backgroundBrush = null;

		private BM layout = null;

		/// <summary>
		/// Flags set to LG.B on the first move; LG.C is added on button down, the bit with value 2
		/// is cleared on button up, and LG.A is set on leave. DrawDropDown and DrawDropDownList
		/// read these flags to pick the drawing state.
		/// </summary>
		private LG mouseState;

		/// <summary>
		/// Part last reported by layout.ED under the cursor; zero means none, so no un-hover redraw
		/// is due.
		/// </summary>
		private RG hotPart;

		/// <summary>
		/// Font for the DropDownList text. It stays null while the ComboBox uses
		/// Control.DefaultFont, and that null is passed on to renderer.NC.
		/// </summary>
		private FJ font = null;

		/// <summary>
		/// Found by class name "Edit"; zero until OnInitialize, OnListBoxCreated or DrawSimple
		/// looks it up.
		/// </summary>
		private System.IntPtr editHandle = System.IntPtr.Zero;

		/// <summary>
		/// Set by OnInitialize from the "ComboLBox" lookup, or overwritten from wParam by
		/// OnListBoxCreated.
		/// </summary>
		private System.IntPtr listHandle = System.IntPtr.Zero;

		/// <summary>
		/// Set after VL(2u) and cleared by OnMouseLeave, so the next move requests leave tracking
		/// again.
		/// </summary>
		private bool mouseTracking = false;

		/// <summary>
		/// When false, OnMouseDown drops button-down and double-click messages: no state change,
		/// and no base call.
		/// </summary>
		private bool clickEnabled = false;

		/// <summary>
		/// Forces the disabled colours and state in every draw routine, and makes RedrawPart return
		/// without drawing.
		/// </summary>
		private bool drawDisabled = false;

		/// <summary>
		/// Zero until the list child is found.
		/// </summary>
		public System.IntPtr HK
		{
			get
			{
				System.IntPtr result = this.listHandle;
				return result;
			}
		}

		internal bool EQ
		{
			get
			{
				bool result = this.drawDisabled;
				return result;
			}
			set
			{
				this.drawDisabled = value;
			}
		}

		internal bool FQ
		{
			get
			{
				bool result = this.clickEnabled;
				return result;
			}
			set
			{
				this.clickEnabled = value;
			}
		}

		/// <summary>
		/// Raised from OnInitialize once per child handle found; cleared in RJ.
		/// </summary>
		public event JM FC;

		/// <summary>
		/// clickEnabled starts true so clicks reach the control; the FontChanged subscription made
		/// here is removed in RJ.
		/// </summary>
		public NF(System.Windows.Forms.ComboBox comboBox)
			:
			base(comboBox)
		{
			this.comboBox = comboBox;
			this.clickEnabled = true;
			this.layout = new BM();
			this.comboBox.FontChanged += new System.EventHandler(this.OnComboBoxFontChanged);
		}

		/// <summary>
		/// While MJ is set, messages 7 and 8 (focus) and 512–515 and 675 (mouse) go straight to
		/// base, so no hover or press state is kept for them.
		/// </summary>
		protected override void QJ(ref System.Windows.Forms.Message m)
		{
			if (this.MJ)
			{
				int msg = m.Msg;
				bool passThrough = msg == 7 || msg == 8 || msg == 512 || msg == 513 || msg == 514 || msg == 515 || msg == 675;
				if (passThrough)
				{
					base.QJ(ref m);
					return;
				}
			}
			// Messages 513 and 515 (button down and double click) share OnMouseDown; any number
			// not listed falls through to base.
			switch (m.Msg)
			{
			case 5:
				this.OnSize(ref m);
				return;
			case 15:
				this.OnPaint(ref m);
				return;
			case 307:
				this.OnCtlColorEdit(ref m);
				return;
			case 308:
				this.OnCtlColorListBox(ref m);
				return;
			case 312:
				this.OnCtlColorStatic(ref m);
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
			case 515:
				this.OnMouseDown(ref m);
				return;
			case 675:
				this.OnMouseLeave(ref m);
				return;
			case 792:
				this.OnPrintClient(ref m);
				return;
			case 14600:
				this.OnInitialize(ref m);
				return;
			case 14601:
				this.OnListBoxCreated(ref m);
				return;
			default:
				base.QJ(ref m);
				return;
			}
		}

		/// <summary>
		/// Draws into an offscreen buffer sized from the window bounds and then copies that buffer
		/// to the window DC.
		/// </summary>
		private void OnPaint(ref System.Windows.Forms.Message m)
		{
			// With default drawing, PL does all the painting.
			if (this.UsesDefaultDrawing())
			{
				this.PL(ref m);
				return;
			}
			DJ bounds = global::A.J.Y(m.HWnd);
			// For an owner-drawn DropDownList, base paints first and the frame is drawn on top of
			// it, so swapping the order would let base paint over the custom frame. Before
			// drawing, CD.J receives LD inset one pixel on each side.
			if (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.DropDownList && this.comboBox.DrawMode != System.Windows.Forms.DrawMode.Normal)
			{
				base.QJ(ref m);
				System.IntPtr hdc = CD.F(this.OJ);
				CD.J(hdc, this.layout.LD.IB + 1, this.layout.LD.KB + 1, this.layout.LD.LB - 1, this.layout.LD.MB - 1);
				QJ buffer = this.renderer.IB(bounds.SB);
				this.DrawComboBox(buffer, bounds, bounds);
				buffer.XB(hdc, bounds);
				CD.zi(hdc, System.IntPtr.Zero);
				CD.F(this.OJ, hdc);
			}
			else
			{
				CD.KC paintStruct;
				System.IntPtr hdc = CD.A(m.HWnd, out paintStruct);
				DJ clip = global::A.J.M(paintStruct.fr);
				// An empty clip skips drawing, but CD.yq still runs to close the CD.A call.
				if (clip.J)
				{
					QJ buffer = this.renderer.IB(bounds.SB);
					buffer.BB(clip);
					this.DrawComboBox(buffer, bounds, clip);
					buffer.XB(hdc, clip);
					// Draws the focus rectangle directly on hdc after the buffer copy, one pixel
					// inside LD: IB and KB gain one and LB and MB lose one, so IB 10 and LB 80
					// become 11 and 79.
					if (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.DropDownList && this.comboBox.Focused)
					{
						DJ textBounds = this.layout.LD;
						CD.WB focusRect = new CD.WB(textBounds.IB + 1, this.layout.LD.KB + 1, this.layout.LD.LB - 1, this.layout.LD.MB - 1);
						CD.A(hdc, ref focusRect);
					}
				}
				CD.yq(m.HWnd, ref paintStruct);
			}
			// A zero result marks the message as handled.
			m.Result = System.IntPtr.Zero;
		}

		/// <summary>
		/// PL always runs. The buffered frame is drawn onto the DC in wParam only when that DC is
		/// non-zero and the style is above Simple (DropDown or DropDownList); Simple combos get the
		/// PL output alone.
		/// </summary>
		private void OnPrintClient(ref System.Windows.Forms.Message m)
		{
			this.PL(ref m);
			System.IntPtr wParam = m.WParam;
			if (wParam != System.IntPtr.Zero && this.comboBox.DropDownStyle > System.Windows.Forms.ComboBoxStyle.Simple)
			{
				DJ bounds = global::A.J.W(m.HWnd);
				QJ buffer = this.renderer.IB(bounds.SB);
				buffer.Y(wParam);
				if (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.DropDown)
				{
					this.DrawDropDown(buffer);
				}
				else
				{
					this.DrawDropDownList(buffer);
				}
				buffer.Z(wParam);
			}
			m.Result = System.IntPtr.Zero;
		}

		/// <summary>
		/// Enabled list boxes share the edit colours; disabled ones take the static colours.
		/// </summary>
		private void OnCtlColorListBox(ref System.Windows.Forms.Message m)
		{
			if (this.comboBox.Enabled)
			{
				this.OnCtlColorEdit(ref m);
				return;
			}
			this.OnCtlColorStatic(ref m);
		}

		/// <summary>
		/// Nothing happens while the combo is enabled, and m.Result stays as it arrived. When it is
		/// disabled, a Window back colour maps to the renderer's ZB/BC pair, a colour with FB set
		/// is looked up by its GB, and any other colour is used as it is, with a brush from DQ.
		/// </summary>
		private void OnCtlColorStatic(ref System.Windows.Forms.Message m)
		{
			TI backColor = new TI(this.comboBox.BackColor);
			System.IntPtr wParam = m.WParam;
			if (!this.comboBox.Enabled)
			{
				if (backColor.GB == System.Drawing.KnownColor.Window)
				{
					CD.P(wParam, this.renderer.ZB.Z);
					m.Result = this.renderer.BC.H;
					return;
				}
				if (backColor.FB)
				{
					CD.P(wParam, ((D)this.renderer).JB(backColor.GB).Z);
					m.Result = ((D)this.renderer).KB(backColor.GB).H;
					return;
				}
				CD.P(wParam, backColor.Z);
				m.Result = this.DQ(backColor).H;
			}
		}

		/// <summary>
		/// Sets the text colour with CD.Q and the background with CD.P on the DC in wParam, and
		/// returns a brush handle in m.Result. drawDisabled overrides everything. Otherwise each
		/// colour is resolved in the same order: the default WindowText/Window colour maps to the
		/// renderer's own value, a colour with FB set goes through the renderer lookup by GB, and
		/// any other colour is used unchanged.
		/// </summary>
		private void OnCtlColorEdit(ref System.Windows.Forms.Message m)
		{
			System.IntPtr wParam = m.WParam;
			TI foreColor = new TI(this.comboBox.ForeColor);
			TI backColor = new TI(this.comboBox.BackColor);
			if (this.drawDisabled)
			{
				CD.P(wParam, this.renderer.ZB.Z);
				CD.Q(wParam, ((D)this.renderer).JB(CH.R).Z);
				m.Result = this.renderer.BC.H;
				return;
			}
			if (foreColor.GB == System.Drawing.KnownColor.WindowText)
			{
				CD.Q(wParam, this.renderer.XB.Z);
			}
			else if (foreColor.FB)
			{
				CD.Q(wParam, ((D)this.renderer).JB(foreColor.GB).Z);
			}
			else
			{
				CD.Q(wParam, foreColor.Z);
			}
			if (backColor.GB == System.Drawing.KnownColor.Window)
			{
				CD.P(wParam, this.renderer.YB.Z);
				m.Result = this.renderer.AC.H;
				return;
			}
			if (backColor.FB)
			{
				CD.P(wParam, ((D)this.renderer).JB(backColor.GB).Z);
				m.Result = ((D)this.renderer).KB(backColor.GB).H;
				return;
			}
			CD.P(wParam, backColor.Z);
			m.Result = this.DQ(backColor).H;
		}

		/// <summary>
		/// Answers message 14600 from UJ by rebuilding the layout from the window bounds and
		/// looking up each child at most once. A handle that is already set, such as listHandle
		/// from OnListBoxCreated, is not looked up again, but FC is still raised for it.
		/// </summary>
		private void OnInitialize(ref System.Windows.Forms.Message m)
		{
			DJ bounds = global::A.J.Y(m.HWnd);
			this.layout.DD(bounds);
			if (this.editHandle == System.IntPtr.Zero)
			{
				this.editHandle = CD.D(m.HWnd, System.IntPtr.Zero, "Edit", System.IntPtr.Zero);
			}
			if (this.listHandle == System.IntPtr.Zero)
			{
				this.listHandle = CD.D(m.HWnd, System.IntPtr.Zero, "ComboLBox", System.IntPtr.Zero);
			}
			if (this.editHandle != System.IntPtr.Zero)
			{
				this.RaiseChildWindowFound(this, new KM(this.editHandle));
			}
			if (this.listHandle != System.IntPtr.Zero)
			{
				this.RaiseChildWindowFound(this, new KM(this.listHandle));
			}
		}

		/// <summary>
		/// wParam carries the list handle and overwrites any earlier value; FC is not raised here.
		/// </summary>
		private void OnListBoxCreated(ref System.Windows.Forms.Message m)
		{
			this.listHandle = m.WParam;
			if (this.editHandle == System.IntPtr.Zero)
			{
				this.editHandle = CD.D(m.HWnd, System.IntPtr.Zero, "Edit", System.IntPtr.Zero);
			}
		}

		/// <summary>
		/// Rebuilds the layout from the new size packed in lParam before base processes the resize.
		/// </summary>
		private void OnSize(ref System.Windows.Forms.Message m)
		{
			this.layout.DD(new DJ(global::A.J.H(m.LParam)));
			base.QJ(ref m);
		}

		/// <summary>
		/// Base runs first. For non-Simple styles without default drawing, it marks hover and asks
		/// once for leave tracking. When ED reports a different part, it redraws the old part
		/// normal (skipped when that part is zero) and the new part hot. Moving from C onto B
		/// redraws C with TK.A and then B with TK.B, and B becomes hotPart.
		/// </summary>
		private void OnMouseMove(ref System.Windows.Forms.Message m)
		{
			base.QJ(ref m);
			if (this.comboBox.DropDownStyle != System.Windows.Forms.ComboBoxStyle.Simple && !this.UsesDefaultDrawing())
			{
				EJ point = global::A.J.H(m.LParam);
				RG part = this.layout.ED(point);
				if (this.mouseState == 0)
				{
					this.mouseState = LG.B;
				}
				if (!this.mouseTracking)
				{
					this.VL(2u);
					this.mouseTracking = true;
				}
				if (part != this.hotPart)
				{
					if (this.hotPart != 0)
					{
						this.RedrawPart(this.hotPart, TK.A);
					}
					this.RedrawPart(part, TK.B);
					this.hotPart = part;
				}
			}
		}

		private void OnMouseDown(ref System.Windows.Forms.Message m)
		{
			if (this.clickEnabled)
			{
				this.mouseState |= LG.C;
				// Only part RG.C gets an immediate pressed redraw; other parts show the pressed
				// flag on the next full paint.
				if (this.comboBox.DropDownStyle != System.Windows.Forms.ComboBoxStyle.Simple && !this.UsesDefaultDrawing() && this.hotPart == RG.C)
				{
					this.RedrawPart(this.hotPart, TK.C);
				}
				base.QJ(ref m);
			}
		}

		private void OnMouseUp(ref System.Windows.Forms.Message m)
		{
			// (LG)(-3) keeps every bit except value 2, so hover survives. Unlike OnMouseDown, this
			// runs even when clickEnabled is false.
			this.mouseState &= (LG)(-3);
			if (this.comboBox.DropDownStyle != System.Windows.Forms.ComboBoxStyle.Simple && !this.UsesDefaultDrawing() && this.hotPart == RG.C)
			{
				this.RedrawPart(this.hotPart, TK.B);
			}
			base.QJ(ref m);
		}

		/// <summary>
		/// RedrawPart with RG.B draws both areas normal, whatever state is passed.
		/// </summary>
		private void OnMouseLeave(ref System.Windows.Forms.Message m)
		{
			base.QJ(ref m);
			this.mouseState = LG.A;
			this.mouseTracking = false;
			if (this.comboBox.DropDownStyle != System.Windows.Forms.ComboBoxStyle.Simple && !this.UsesDefaultDrawing())
			{
				this.RedrawPart(RG.B, TK.A);
				this.hotPart = RG.A;
			}
		}

		/// <summary>
		/// The renderer must be set before UJ, which reads renderer.CC. A value that is not an RE
		/// throws on the cast.
		/// </summary>
		public override object GJ
		{
			get
			{
				object result = this.renderer;
				return result;
			}
			set
			{
				this.renderer = (RE)value;
				base.GJ = value;
			}
		}

		/// <summary>
		/// KJ guards the release of the brush and font and the FontChanged unhook; base.RJ runs in
		/// every case.
		/// </summary>
		protected override void RJ(bool disposing)
		{
			if (disposing)
			{
				if (!this.KJ)
				{
					if (this.backgroundBrush != null)
					{
						this.backgroundBrush.Dispose();
					}
					if (this.font != null)
					{
						this.font.Dispose();
					}
					this.FC = null;
					this.comboBox.FontChanged -= new System.EventHandler(this.OnComboBoxFontChanged);
					this.renderer = null;
					this.comboBox = null;
					this.font = null;
					this.backgroundBrush = null;
				}
			}
			base.RJ(disposing);
		}

		private void RaiseChildWindowFound(object sender, KM e)
		{
			if (this.FC != null)
			{
				this.FC(sender, e);
			}
		}

		/// <summary>
		/// Disposes the old font and wraps the new one, unless the new one is Control.DefaultFont,
		/// in which case font stays null.
		/// </summary>
		private void OnComboBoxFontChanged(object sender, System.EventArgs e)
		{
			if (this.font != null)
			{
				this.font.Dispose();
				this.font = null;
			}
			if (this.comboBox.Font != System.Windows.Forms.Control.DefaultFont)
			{
				this.font = new FJ(this.comboBox.Font);
			}
		}

		/// <summary>
		/// Order matters: the scroll-bar width and renderer.CC feed the layout before DD computes
		/// the parts, and 14600 is issued only after the layout exists, because OnInitialize uses
		/// it.
		/// </summary>
		protected override void UJ(System.IntPtr handle)
		{
			base.UJ(handle);
			this.WL(false);
			if (this.comboBox.Font != System.Windows.Forms.Control.DefaultFont)
			{
				this.font = new FJ(this.comboBox.Font);
			}
			this.layout.MG = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
			this.layout.LG = this.renderer.CC;
			this.layout.DD(global::A.DJ.H(this.comboBox.ClientRectangle));
			CD.B(handle, 14600u, 0, 0u);
			if (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.Simple)
			{
				this.UL();
			}
			this.YJ();
		}

		/// <summary>
		/// Disposes the font created in UJ and calls WL(true) where UJ called WL(false).
		/// </summary>
		protected override void VJ(System.IntPtr handle)
		{
			base.VJ(handle);
			if (this.font != null)
			{
				this.font.Dispose();
				this.font = null;
			}
			this.WL(true);
			if (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.Simple)
			{
				this.UL();
			}
			this.YJ();
		}

		/// <summary>
		/// Dispatches by DropDownStyle; the style routines use neither bounds nor clip.
		/// </summary>
		private void DrawComboBox(QJ buffer, DJ bounds, DJ clip)
		{
			if (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.Simple)
			{
				this.DrawSimple(buffer);
				return;
			}
			if (this.comboBox.DropDownStyle == System.Windows.Forms.ComboBoxStyle.DropDown)
			{
				this.DrawDropDown(buffer);
				return;
			}
			this.DrawDropDownList(buffer);
		}

		/// <summary>
		/// State precedence: disabled or drawDisabled beats pressed, pressed beats hover, and
		/// otherwise the state is normal.
		/// </summary>
		private void DrawDropDown(QJ buffer)
		{
			TK state;
			if (!this.comboBox.Enabled || this.drawDisabled)
			{
				state = TK.D;
			}
			else if ((this.mouseState & LG.C) != 0)
			{
				state = TK.C;
			}
			else if ((this.mouseState & LG.B) != 0)
			{
				state = TK.B;
			}
			else
			{
				state = TK.A;
			}
			this.renderer.FD(buffer, this.layout.GD, state);
			this.renderer.GD(buffer, this.layout.NG, state);
		}

		private void DrawDropDownList(QJ buffer)
		{
			TK state;
			if (!this.comboBox.Enabled || this.drawDisabled)
			{
				state = TK.D;
			}
			else if ((this.mouseState & LG.C) != 0)
			{
				state = TK.C;
			}
			else if ((this.mouseState & LG.B) != 0)
			{
				state = TK.B;
			}
			else
			{
				state = TK.A;
			}
			// Q(1) is applied once for the background fill and again for the text rectangle.
			DJ textBounds = this.layout.LD;
			textBounds.Q(1);
			this.renderer.FD(buffer, this.layout.GD, state);
			this.renderer.GD(buffer, this.layout.NG, state);
			// Fill and text are drawn only for DrawMode.Normal; for other modes, OnPaint has
			// already let base paint.
			if (this.comboBox.DrawMode == System.Windows.Forms.DrawMode.Normal)
			{
				bool focused = this.comboBox.Focused;
				// Background precedence: disabled uses BC, then focus uses Highlight, then a
				// Window back colour uses AC, then a colour with FB set goes through the lookup,
				// and otherwise the custom colour is used.
				if (state == TK.D)
				{
					buffer.NB(textBounds, this.renderer.BC);
				}
				else
				{
					TI backColor = new TI(this.comboBox.BackColor);
					if (focused)
					{
						buffer.NB(textBounds, ((D)this.renderer).KB(System.Drawing.KnownColor.Highlight));
					}
					else if (backColor.GB == System.Drawing.KnownColor.Window)
					{
						buffer.NB(textBounds, this.renderer.AC);
					}
					else if (backColor.FB)
					{
						buffer.NB(textBounds, ((D)this.renderer).KB(backColor.GB));
					}
					else
					{
						buffer.NB(textBounds, backColor);
					}
				}
				// The text colour follows the same precedence, with focus taking CH.O; a custom
				// colour that matches no branch is used unchanged.
				TI foreColor = new TI(this.comboBox.ForeColor);
				if (state == TK.D)
				{
					foreColor = ((D)this.renderer).JB(CH.R);
				}
				else if (focused)
				{
					foreColor = ((D)this.renderer).JB(CH.O);
				}
				else if (foreColor.GB == System.Drawing.KnownColor.WindowText)
				{
					foreColor = this.renderer.XB;
				}
				else if (foreColor.FB)
				{
					foreColor = ((D)this.renderer).JB(foreColor.GB);
				}
				DJ textRect = textBounds;
				textRect.Q(1);
				this.renderer.NC(buffer, this.comboBox.Text, textRect, this.font, foreColor, 4u, state);
			}
		}

		/// <summary>
		/// Fills GD only when IntegralHeight is set, then frames the Edit child's rectangle from
		/// CD.B adjusted by S(6, 6), looking the child up here if no earlier lookup found it.
		/// </summary>
		private void DrawSimple(QJ buffer)
		{
			TK state;
			if (!this.comboBox.Enabled || this.drawDisabled)
			{
				state = TK.D;
			}
			else
			{
				state = TK.A;
			}
			if (this.comboBox.IntegralHeight)
			{
				buffer.NB(this.layout.GD, ((D)this.renderer).KB(CH.P));
			}
			if (this.editHandle == System.IntPtr.Zero)
			{
				this.editHandle = CD.D(this.OJ, System.IntPtr.Zero, "Edit", System.IntPtr.Zero);
			}
			CD.WB editRect = default(CD.WB);
			CD.B(this.editHandle, ref editRect);
			DJ frameBounds = new DJ(editRect.C, editRect.D);
			frameBounds.S(6, 6);
			this.renderer.FD(buffer, frameBounds, state);
		}

		/// <summary>
		/// Redraws immediately outside the paint message into a DC from OJ, copying only layout.GD
		/// to it. For RG.B the given state is ignored and both areas draw normal.
		/// </summary>
		private void RedrawPart(RG part, TK state)
		{
			if (this.drawDisabled)
			{
				return;
			}
			System.IntPtr hdc = CD.F(this.OJ);
			CD.J(hdc, this.layout.LD.IB + 1, this.layout.LD.KB + 1, this.layout.LD.LB - 1, this.layout.LD.MB - 1);
			QJ buffer = this.renderer.IB(this.layout.GD.SB);
			if (part == RG.B)
			{
				this.renderer.FD(buffer, this.layout.GD, TK.A);
				this.renderer.GD(buffer, this.layout.NG, TK.A);
			}
			else
			{
				this.renderer.FD(buffer, this.layout.GD, state);
				this.renderer.GD(buffer, this.layout.NG, state);
			}
			buffer.XB(hdc, this.layout.GD);
			CD.zi(hdc, System.IntPtr.Zero);
			CD.F(this.OJ, hdc);
		}

		/// <summary>
		/// True when renderer.OB is set and FlatStyle is Flat or Popup, the values below Standard;
		/// hover, press and custom paint handling are then skipped.
		/// </summary>
		private bool UsesDefaultDrawing()
		{
			return this.renderer.OB && this.comboBox.FlatStyle < System.Windows.Forms.FlatStyle.Standard;
		}

		/// <summary>
		/// Returns null when color.X is set. Otherwise it keeps a single brush and rebuilds it when
		/// TI.U(color, cached G) is true. RJ disposes that brush, so callers must not dispose what
		/// DQ returns.
		/// </summary>
		public GJ DQ(TI color)
		{
			if (color.X)
			{
				return null;
			}
			if (this.backgroundBrush == null)
			{
				this.backgroundBrush = new GJ(color);
			}
			else if (TI.U(color, this.backgroundBrush.G))
			{
				this.backgroundBrush.Dispose();
				this.backgroundBrush = new GJ(color);
			}
			return this.backgroundBrush;
		}
	}
}
