/*
 * Skins a Label by taking over its move, paint, erase-background, UI-state and print-client
 * messages and drawing background, image and text itself through the skin object in GJ. OnPaint
 * and PaintTo both end in DrawLabel, which picks the background source, applies padding, builds
 * text flags and hands text and font to skin.NC. hideAccelerators follows UI-state updates, and
 * ShowAccelerators asks the root window for them once. labelFont mirrors the label's font: built
 * in UJ or on FontChanged, disposed in VJ and RJ, and left null for the default font.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
namespace A
{
	internal sealed class LabelSubClasser : L, R
	{
		private const int FirstNibbleMask = 15;
		private const int SecondNibbleMask = 240;
		private const int ThirdNibbleMask = 3840;
		private const int TextIndent = 3;
		private Label label;
		/// <summary>
		/// Control used in place of the parent for background drawing, set through R.AK; used only
		/// while it has a handle and CD.zb accepts that handle.
		/// </summary>
		private Control backgroundSource;
		private KE skin;
		/// <summary>
		/// Starts true, so mnemonic underlines stay hidden until a UI-state update clears the flag
		/// or the system setting shows them.
		/// </summary>
		private bool hideAccelerators;
		/// <summary>
		/// Set the first time ShowAccelerators runs, so the system setting is read and the root
		/// window asked only once.
		/// </summary>
		private bool uiStateQueried;
		/// <summary>
		/// Stays null while the label uses Control.DefaultFont; skin.NC then receives null.
		/// </summary>
		private FJ labelFont;
		public LabelSubClasser(Label label) : base(label)
		{
			this.hideAccelerators = true;
			this.label = label;
			// Unsubscribed in RJ; the handler rebuilds labelFont whenever the font changes.
			this.label.FontChanged += new EventHandler(this.OnFontChanged);
		}
		protected override void QJ(ref Message m)
		{
			// Win32 ids: 3 move, 15 paint, 20 erase background, 296 update UI state, 792 print
			// client.
			switch (m.Msg)
			{
			case 3:
				this.OnMove(ref m);
				return;
			case 15:
				this.OnPaint(ref m);
				return;
			case 20:
				this.OnEraseBackground(ref m);
				return;
			case 296:
				this.OnUpdateUIState(ref m);
				return;
			case 792:
				this.OnPrintClient(ref m);
				return;
			}
			base.QJ(ref m);
		}
		private void OnPaint(ref Message m)
		{
			// A non-zero WParam carries a device context to draw into directly, bypassing the
			// paint-struct path.
			if (m.WParam != IntPtr.Zero)
			{
				this.PaintTo(m.WParam);
			}
			else
			{
				if (this.FM)
				{
					this.PL(ref m);
				}
				CD.KC paintStruct;
				IntPtr hdc = CD.A(m.HWnd, out paintStruct);
				DJ paintRect = global::A.J.M(paintStruct.fr);
				// Only the invalid part is drawn: paintRect goes to canvas.BB and XB copies only
				// paintRect. When J is false, drawing is skipped but CD.yq still runs with the
				// paint struct.
				if (paintRect.J)
				{
					DJ clientRect = global::A.J.Y(m.HWnd);
					QJ canvas = this.skin.IB(clientRect.SB);
					canvas.BB(paintRect);
					this.DrawLabel(canvas, clientRect, paintRect);
					canvas.XB(hdc, paintRect);
				}
				CD.yq(m.HWnd, ref paintStruct);
			}
			m.Result = IntPtr.Zero;
		}
		private void OnPrintClient(ref Message m)
		{
			IntPtr hdc = m.WParam;
			if (hdc != IntPtr.Zero)
			{
				this.PaintTo(hdc);
			}
			m.Result = IntPtr.Zero;
		}
		private void PaintTo(IntPtr hdc)
		{
			DJ clientRect = global::A.J.Y(this.OJ);
			QJ canvas = this.skin.IB(clientRect.SB);
			this.DrawLabel(canvas, clientRect, clientRect);
			canvas.XB(hdc, clientRect);
		}
		private void OnEraseBackground(ref Message m)
		{
			// Claims the erase so no default background appears; DrawLabel fills the background
			// instead.
			m.Result = new IntPtr(1);
		}
		private void OnUpdateUIState(ref Message m)
		{
			int action = global::A.J.K(m.WParam);
			int flags = global::A.J.L(m.WParam);
			// Action 1 with bit 2 set hides accelerators and action 2 with bit 2 set shows them;
			// any other combination leaves the flag unchanged.
			if (action == 1)
			{
				if ((flags & 2) != 0)
				{
					this.hideAccelerators = true;
				}
			}
			else
			{
				if (action == 2)
				{
					if ((flags & 2) != 0)
					{
						this.hideAccelerators = false;
					}
				}
			}
			base.QJ(ref m);
		}
		private void OnMove(ref Message m)
		{
			base.QJ(ref m);
			// Only borderless labels run YJ after moving.
			if (this.label.BorderStyle == BorderStyle.None)
			{
				this.YJ();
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
				this.skin = (KE)value;
				base.GJ = value;
			}
		}
		Control R.AK
		{
			get
			{
				return this.backgroundSource;
			}
			set
			{
				this.backgroundSource = value;
			}
		}
		protected override void RJ(bool disposing)
		{
			if (disposing && !this.KJ)
			{
				if (this.labelFont != null)
				{
					this.labelFont.Dispose();
				}
				this.label.FontChanged -= new EventHandler(this.OnFontChanged);
				this.skin = null;
				this.label = null;
				this.backgroundSource = null;
			}
			base.RJ(disposing);
		}
		private void DrawLabel(QJ canvas, DJ textBounds, DJ clipBounds)
		{
			OG state = OG.A;
			if (!this.label.Enabled)
			{
				state = OG.B;
			}
			// The text rectangle starts 3 pixels further along IB, while background fills still
			// use clipBounds.
			textBounds.IB += 3;
			TI backColor = new TI(this.label.BackColor);
			// When TI reports Y or the colour is KnownColor.Control, the background is drawn from
			// the parent or from backgroundSource; other colours where FB holds use the skin's
			// brush for that known colour.
			if (backColor.Y || backColor.GB == KnownColor.Control)
			{
				Control parent = this.label.Parent;
				if (this.backgroundSource != null && this.backgroundSource.IsHandleCreated && CD.zb(this.backgroundSource.Handle))
				{
					parent = this.backgroundSource;
				}
				this.ZL(canvas, parent, textBounds, clipBounds);
			}
			else if (backColor.FB)
			{
				canvas.NB(clipBounds, ((D)this.skin).KB(backColor.GB));
			}
			else
			{
				canvas.NB(clipBounds, backColor);
			}
			Padding padding = this.label.Padding;
			// Padding.All is -1 when the sides differ, so a positive All pads evenly and a
			// negative one passes the four sides separately; zero padding is skipped.
			if (padding.All != 0)
			{
				if (padding.All > 0)
				{
					textBounds.Q(padding.All);
				}
				else
				{
					textBounds.Q(padding.Left, padding.Top, padding.Right, padding.Bottom);
				}
			}
			// Base text flags 8208, plus 32768 for AutoEllipsis, plus 2048 when mnemonics are off
			// or 1048576 when they are on but accelerators are hidden; the alignment bits from
			// ND.K are ORed in last.
			uint flags = 8208u;
			if (this.label.AutoEllipsis)
			{
				flags |= 32768u;
			}
			if (!this.label.UseMnemonic)
			{
				flags |= 2048u;
			}
			else
			{
				if (!this.ShowAccelerators())
				{
					flags |= 1048576u;
				}
			}
			flags |= ND.K(this.label.TextAlign);
			if (this.label.Image != null)
			{
				// The image is drawn before the text; the last argument is false when the label is
				// disabled.
				ND.F(canvas, this.label.Image, textBounds, this.label.ImageAlign, state != OG.B);
			}
			TI foreColor = new TI(this.label.ForeColor);
			this.skin.NC(canvas, this.label.Text, textBounds, this.labelFont, flags, foreColor, state);
		}
		private void OnFontChanged(object sender, EventArgs e)
		{
			if (this.labelFont != null)
			{
				this.labelFont.Dispose();
				this.labelFont = null;
			}
			// A reference comparison, so a label using the shared default font keeps labelFont
			// null.
			if (!object.ReferenceEquals(this.label.Font, Control.DefaultFont))
			{
				this.labelFont = new FJ(this.label.Font);
			}
		}
		private bool ShowAccelerators()
		{
			if (!this.uiStateQueried)
			{
				// If the system always underlines access keys, accelerators are shown and no
				// message is sent.
				if (SystemInformation.MenuAccessKeysUnderlined)
				{
					this.hideAccelerators = false;
					this.uiStateQueried = true;
					return true;
				}
				// Otherwise rootWindow gets message 295 (change UI state) with J.I(1, 3); the
				// resulting update-UI-state messages reach OnUpdateUIState, and meanwhile the
				// current flag is returned.
				IntPtr rootWindow = CD.E(this.OJ, 2u);
				this.uiStateQueried = true;
				CD.za(rootWindow, 295u, global::A.J.I(1, 3), IntPtr.Zero);
			}
			return !this.hideAccelerators;
		}
		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			if (!object.ReferenceEquals(this.label.Font, Control.DefaultFont))
			{
				this.labelFont = new FJ(this.label.Font);
			}
			this.YJ();
		}
		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			if (this.labelFont != null)
			{
				this.labelFont.Dispose();
				this.labelFont = null;
			}
			this.YJ();
		}
	}
}
