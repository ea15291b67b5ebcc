/*
 * Subclasses a native combo box by window handle and repaints it through the renderer in GJ,
 * taking its kind from window style bits instead of a WinForms ComboBox. UJ reads the style, seeds
 * the layout and issues private message 14600, which OnInitialize answers by finding the Edit
 * child, recording its rectangle and fetching the window font. QJ routes size, paint, mouse and a
 * 37137 notification to handlers, and the mouse handlers track hover and press so that only the
 * part that changed is redrawn. The enabled state comes from CD.yx on the window.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
	internal sealed class OF : a
	{
		private RE renderer = null;

		private BM layout = null;

		private LG mouseState;

		private RG hotPart;

		/// <summary>
		/// Edit child rectangle after CD.A converts it against OJ; its IB chooses the paint path in
		/// OnPaint, and DrawSimple frames it.
		/// </summary>
		private DJ editBounds;

		private System.IntPtr editHandle = System.IntPtr.Zero;

		private FJ font = null;

		private int windowStyle = 0;

		/// <summary>
		/// Low four bits of the style read at index -16: 1 draws as simple, 2 as drop-down, and
		/// anything else as drop-down list.
		/// </summary>
		private int comboType = 0;

		private bool focused = false;

		private bool mouseTracking = false;

		/// <summary>
		/// Set when style bit 16 or 32 is on.
		/// </summary>
		private bool ownerDraw = false;

		public OF(System.IntPtr handle) : base(handle)
		{
			this.layout = new BM();
		}

		/// <summary>
		/// Messages not listed, including focus and colour messages, go straight to base; 513 and
		/// 515 share OnMouseDown.
		/// </summary>
		protected override void QJ(ref a.N m)
		{
			switch (m.ac)
			{
				case 5:
				{
					this.OnSize(ref m);
					break;
				}

				case 15:
				{
					this.OnPaint(ref m);
					break;
				}

				case 512:
				{
					this.OnMouseMove(ref m);
					break;
				}

				case 513:
				{
					this.OnMouseDown(ref m);
					break;
				}

				case 514:
				{
					this.OnMouseUp(ref m);
					break;
				}

				case 515:
				{
					this.OnMouseDown(ref m);
					break;
				}

				case 675:
				{
					this.OnMouseLeave(ref m);
					break;
				}

				case 14600:
				{
					this.OnInitialize(ref m);
					break;
				}

				case 37137:
				{
					this.OnStateNotification(ref m);
					break;
				}

				default:
				{
					base.QJ(ref m);
					break;
				}
			}
		}

		private void OnPaint(ref a.N m)
		{
			DJ bounds = J.Y(m.A);
			// Base paints first and the custom frame goes on top for owner-drawn type 3, or for
			// any non-simple type whose edit IB is 5 or more. A type 2 combo with IB 6 takes this
			// path; one with IB 3 takes the buffered clip path. Only LB is inset for CD.J here.
			if ((this.comboType == 3 && this.ownerDraw) || this.comboType != 1 && this.editBounds.IB >= 5)
			{
				base.QJ(ref m);
				System.IntPtr hdc = CD.F(this.OJ);
				CD.J(hdc, this.layout.LD.IB, this.layout.LD.KB, this.layout.LD.LB - 1, this.layout.LD.MB);
				QJ buffer = this.renderer.IB(bounds.SB);
				this.DrawComboBox(buffer, bounds, bounds);
				buffer.XB(hdc, bounds);
				CD.zi(hdc, System.IntPtr.Zero);
				CD.F(this.OJ, hdc);
			}
			else
			{
				CD.KC paintStruct;
				System.IntPtr hdc = CD.A(m.A, out paintStruct);
				DJ clip = J.M(paintStruct.fr);
				if (clip.J)
				{
					QJ buffer = this.renderer.IB(bounds.SB);
					buffer.BB(clip);
					this.DrawComboBox(buffer, bounds, clip);
					buffer.XB(hdc, clip);
					if (this.comboType == 3 && this.focused)
					{
						DJ textBounds = this.layout.LD;
						CD.WB focusRect = new CD.WB(textBounds.IB + 1, this.layout.LD.KB + 1, this.layout.LD.LB - 1, this.layout.LD.MB - 1);
						CD.A(hdc, ref focusRect);
					}
				}
				CD.yq(m.A, ref paintStruct);
			}
			m.D = System.IntPtr.Zero;
		}

		/// <summary>
		/// Layout and editBounds are refreshed before base runs, since OnPaint's path choice
		/// depends on both.
		/// </summary>
		private void OnSize(ref a.N m)
		{
			this.layout.DD(new DJ(J.H(m.B)));
			if (this.editHandle != System.IntPtr.Zero)
			{
				CD.WB editRect = default(CD.WB);
				CD.B(this.editHandle, ref editRect);
				CD.A(this.editHandle, this.OJ, ref editRect, 2);
				this.editBounds = new DJ(editRect.eq, editRect.er, editRect.es, editRect.et);
			}
			base.QJ(ref m);
		}

		/// <summary>
		/// J.p extracts a code from m.C; only codes 7 and 8 call YJ, and only for owner-drawn
		/// combos.
		/// </summary>
		private void OnStateNotification(ref a.N m)
		{
			int code = J.p(m.C);
			if (code == 7 || code == 8)
			{
				if (this.ownerDraw)
				{
					this.YJ();
				}
			}
		}

		/// <summary>
		/// Same hover logic as NF, but leave tracking is requested directly and only simple combos
		/// are skipped.
		/// </summary>
		private void OnMouseMove(ref a.N m)
		{
			base.QJ(ref m);
			if (this.comboType != 1)
			{
				EJ point = J.H(m.B);
				RG part = this.layout.ED(point);
				if (this.mouseState == 0)
				{
					this.mouseState = LG.B;
				}
				// Requests leave tracking with TrackMouseEvent: the structure size matches the process
				// and flag 2 asks for mouse-leave, without which hover never clears.
				if (this.mouseTracking == false)
				{
					CD.IC trackInfo = default(CD.IC);
					trackInfo.A = (uint)System.Runtime.InteropServices.Marshal.SizeOf(typeof(CD.IC));
					trackInfo.fp = m.A;
					trackInfo.B = 2u;
					trackInfo.C = 0u;
					CD.A(ref trackInfo);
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

		/// <summary>
		/// Has no click gate: the pressed flag is always set and base always runs.
		/// </summary>
		private void OnMouseDown(ref a.N m)
		{
			this.mouseState |= LG.C;
			if (this.hotPart == RG.C)
			{
				this.RedrawPart(this.hotPart, TK.C);
			}
			base.QJ(ref m);
		}

		private void OnMouseUp(ref a.N m)
		{
			// -3 keeps every bit except value 2, so only that flag is cleared.
			this.mouseState &= (LG)(-3);
			if (this.hotPart == RG.C)
			{
				this.RedrawPart(this.hotPart, TK.B);
			}
			base.QJ(ref m);
		}

		/// <summary>
		/// Base never receives the leave message here. RedrawPart returns early for simple combos,
		/// but the state is still reset.
		/// </summary>
		private void OnMouseLeave(ref a.N m)
		{
			this.mouseState = LG.A;
			this.mouseTracking = false;
			this.RedrawPart(RG.B, TK.A);
			this.hotPart = RG.A;
		}

		/// <summary>
		/// When an Edit child exists, its mapped rectangle is stored and a type 3 combo is
		/// reclassified as 2, which changes the later paint and draw choices.
		/// </summary>
		private void OnInitialize(ref a.N m)
		{
			DJ bounds = J.Y(m.A);
			this.layout.DD(bounds);
			if (this.editHandle == System.IntPtr.Zero)
			{
				this.editHandle = CD.D(m.A, System.IntPtr.Zero, "Edit", System.IntPtr.Zero);
			}
			if (this.editHandle != System.IntPtr.Zero)
			{
				CD.WB editRect = default(CD.WB);
				CD.B(this.editHandle, ref editRect);
				CD.A(this.editHandle, this.OJ, ref editRect, 2);
				this.editBounds = new DJ(editRect.eq, editRect.er, editRect.es, editRect.et);
				if (this.comboType == 3)
				{
					this.comboType = 2;
				}
			}
			// Message 49 (WM_GETFONT) returns the font handle; a zero handle means the system
			// font, so the shared FontHandle.L is used instead.
			System.IntPtr fontHandle = CD.B(this.OJ, 49u, 0, System.IntPtr.Zero);
			if (fontHandle != System.IntPtr.Zero)
			{
				this.font = new FJ(fontHandle);
			}
			else
			{
				this.font = global::A.FontHandle.L;
			}
			this.YJ();
		}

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

		protected override void RJ(bool disposing)
		{
			if (disposing && !this.KJ)
			{
				// FontHandle.L was not created by this instance, so it is skipped on dispose.
				if (this.font != null && !object.ReferenceEquals(this.font, global::A.FontHandle.L))
				{
					this.font.Dispose();
				}
				this.font = null;
				this.layout = null;
				this.renderer = null;
			}
			base.RJ(disposing);
		}

		/// <summary>
		/// The renderer must already be set, because CC is read here. The style is read before
		/// 14600 is issued so that OnInitialize can adjust comboType.
		/// </summary>
		protected override void UJ(System.IntPtr handle)
		{
			base.UJ(handle);
			this.WL(false);
			this.layout.MG = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
			this.layout.LG = this.renderer.CC;
			this.layout.DD(J.Y(handle));
			this.windowStyle = J.D(handle, -16);
			this.comboType = this.windowStyle & 15;
			this.ownerDraw = ((this.windowStyle & 48) != 0);
			CD.B(handle, 14600u, 0, 0u);
		}

		private void DrawComboBox(QJ buffer, DJ bounds, DJ clip)
		{
			if (this.comboType == 1)
			{
				this.DrawSimple(buffer);
				return;
			}
			if (this.comboType == 2)
			{
				this.DrawDropDown(buffer);
				return;
			}
			this.DrawDropDownList(buffer);
		}

		private void DrawDropDown(QJ buffer)
		{
			TK state;
			if (!CD.yx(this.OJ))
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

		/// <summary>
		/// The text comes from J.Q(OJ) with colour CH.I by default, overridden by the disabled or
		/// focused colour.
		/// </summary>
		private void DrawDropDownList(QJ buffer)
		{
			TK state;
			if (!CD.yx(this.OJ))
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
			DJ textBounds = this.layout.LD;
			textBounds.Q(1);
			this.renderer.FD(buffer, this.layout.GD, state);
			this.renderer.GD(buffer, this.layout.NG, state);
			if (state == TK.D)
			{
				buffer.NB(textBounds, this.renderer.BC);
			}
			else if (this.focused)
			{
				buffer.NB(textBounds, ((D)this.renderer).KB(System.Drawing.KnownColor.Highlight));
			}
			else
			{
				buffer.NB(textBounds, this.renderer.AC);
			}
			TI textColor = ((D)this.renderer).JB(CH.I);
			if (state == TK.D)
			{
				textColor = ((D)this.renderer).JB(CH.R);
			}
			else if (this.focused)
			{
				textColor = ((D)this.renderer).JB(CH.O);
			}
			DJ textRect = textBounds;
			textRect.Q(1);
			this.renderer.NC(buffer, J.Q(this.OJ), textRect, this.font, textColor, 4u, state);
		}

		/// <summary>
		/// Always fills GD first, then frames editBounds adjusted by S(6, 6).
		/// </summary>
		private void DrawSimple(QJ buffer)
		{
			TK state;
			if (!CD.yx(this.OJ))
			{
				state = TK.D;
			}
			else
			{
				state = TK.A;
			}
			buffer.NB(this.layout.GD, ((D)this.renderer).KB(CH.P));
			DJ frameBounds = new DJ(this.editBounds.SB);
			frameBounds.S(6, 6);
			this.renderer.FD(buffer, frameBounds, state);
		}

		/// <summary>
		/// The same immediate redraw as NF, skipped for simple combos instead of for drawDisabled;
		/// RG.B forces the normal state.
		/// </summary>
		private void RedrawPart(RG part, TK state)
		{
			if (this.comboType != 1)
			{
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
		}
	}
}
