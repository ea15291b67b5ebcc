/*
 * Skins a LinkLabel. While the handle exists, a system back color is replaced by the skin's
 * matching color, and the original is restored when the handle goes; the S interface calls the
 * same two methods. When the skin's RB and DM are set, GN answers background erase messages by
 * painting into a skin buffer and copying that to the device context. GN paints the parent's image
 * when the back color's Y is set, a skin-mapped color when FB is set, or else the plain color,
 * then any background image.
 */
namespace A
{
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using System;

	internal sealed class T : L, R, S
	{
		private LinkLabel linkLabel;
		private LE skin;
		private Control transparencyParent;
		private Color originalBackColor;

		public T(LinkLabel label) : base(label)
		{
			this.linkLabel = label;
			this.originalBackColor = this.linkLabel.BackColor;
		}

		protected override void QJ(ref Message m)
		{
			switch (m.Msg)
			{
				case 20:
					WmEraseBackground(ref m);
					return;
			}
			base.QJ(ref m);
		}

		private void WmEraseBackground(ref Message m)
		{
			// A zero WParam carries no device context, so such messages go to the base unchanged.
			if (this.skin.RB && (this.DM && (m.WParam != IntPtr.Zero)))
			{
				IntPtr hDC = m.WParam;
				CD.WB clipBox;
				CD.D(hDC, out clipBox);
				DJ updateRect = global::A.J.M(clipBox);
				if (updateRect.J)
				{
					DJ bounds = global::A.J.Y(m.HWnd);
					QJ buffer = this.skin.IB(bounds.SB);
					buffer.BB(updateRect);
					this.GN(buffer, bounds, updateRect);
					buffer.XB(hDC, updateRect);
				}
				// A nonzero result marks the background as erased, so default erasing does not
				// paint over it.
				m.Result = new IntPtr(1L);
			}
			else
			{
				base.QJ(ref m);
			}
		}

		public override Object GJ {
			get { return this.skin; }
			set
			{
				this.skin = (LE) value;
				base.GJ = value;
			}
		}

		public override void FJ()
		{
			base.FJ();
			if (this.HJ) {
				this.ApplySkinBackColor();
			}
		}

		public override Boolean WJ {
			get { return true; }
		}

		void S.BK()
		{
			this.ApplySkinBackColor();
		}

		void S.CK()
		{
			this.RestoreBackColor();
		}
		
		Control R.AK {
			get { return this.transparencyParent; }
			set { this.transparencyParent = value; }
		}

		protected override void RJ(Boolean disposing)
		{
			if (disposing && !this.KJ) {
				this.linkLabel = null;
				this.transparencyParent = null;
				this.skin = null;
			}
			base.RJ(disposing);
		}

		internal void GN(QJ buffer, DJ bounds, DJ updateRect)
		{
			TI backColor = new TI(this.linkLabel.BackColor);
			if (backColor.Y)
			{
				Control parent = this.linkLabel.Parent;
				// The R.AK control replaces the label's parent as the source of the see-through
				// image, but only while it has a handle and CD.zb is true for it.
				if ((this.transparencyParent != null) && (this.transparencyParent.IsHandleCreated && CD.zb(this.transparencyParent.Handle)))
				{
					parent = this.transparencyParent;
				}
				this.ZL(buffer, parent, bounds, updateRect);
			}
			else if (backColor.FB)
			{
				buffer.NB(updateRect, ((D) this.skin).KB(backColor.GB));
			}
			else
			{
				buffer.NB(updateRect, backColor);
			}
			if (this.linkLabel.BackgroundImage != null)
			{
				DJ imageRect = global::A.DJ.H(this.linkLabel.DisplayRectangle);
				this.AM(buffer, imageRect, updateRect, imageRect.OB);
			}
		}

		private void ApplySkinBackColor()
		{
			// A back color set to a non-system value is left as it is.
			if (this.originalBackColor.IsSystemColor)
			{
				this.linkLabel.BackColor = ((D) this.skin).JB(this.originalBackColor.ToKnownColor()).V();
			}
		}

		private void RestoreBackColor()
		{
			this.linkLabel.BackColor = this.originalBackColor;
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			this.ApplySkinBackColor();
		}

		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			this.RestoreBackColor();
			// Properties are refreshed only when MJ is set and the label is losing its handle
			// without being disposed.
			if (this.MJ && !this.linkLabel.IsHandleCreated && !this.linkLabel.Disposing)
			{
				TypeDescriptor.Refresh(this.linkLabel);
			}
		}
	}
}
