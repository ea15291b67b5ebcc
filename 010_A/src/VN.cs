/*
 * Paints a GroupBox itself, with QJ routing its window messages to handlers. Each paint path
 * builds a canvas from skin.IB at the window's size, draws through DrawGroupBox and copies the
 * result to the DC with XB. When MJ is set, PL receives paint messages, and only the region saved
 * by WmEraseBackground is redrawn afterwards. Child controls such as WN send message 14592 to have
 * the group box drawn onto their own canvas.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Windows.Forms.Layout;
using System.Windows.Forms.VisualStyles;
using Microsoft.Win32;
namespace A
{
	internal sealed class VN : L, R
	{
		private GroupBox groupBox;

		private Control backgroundParent;

		private H skin;

		private DJ eraseBounds;

		private FJ captionFont;

		private bool hideAccelerators;

		private bool uiStateQueried;

		public VN(GroupBox groupBox) : base(groupBox)
		{
			this.hideAccelerators=true;
			this.groupBox=groupBox;
			this.groupBox.FontChanged+=new EventHandler(OnFontChanged);
		}

		protected override void QJ(ref Message message)
		{
			if (this.MJ)
			{
				int msg=message.Msg;
				switch (msg)
				{
				case 296:
				case 10:
					this.PL(ref message);
					return;
				case 15:
					this.PL(ref message);
					this.PaintErasedArea(ref message);
					return;
				}
			}
			switch (message.Msg)
			{
			case 3:
				this.WmMove(ref message);
				return;
			case 10:
				this.WmEnable(ref message);
				return;
			case 15:
				this.WmPaint(ref message);
				return;
			case 20:
				this.WmEraseBackground(ref message);
				return;
			case 296:
				this.WmUpdateUiState(ref message);
				return;
			case 792:
				this.WmPrintClient(ref message);
				return;
			case 14592:
				this.WmPaintChildBackground(ref message);
				return;
			}
			base.QJ(ref message);
		}

		private void WmPaint(ref Message message)
		{
			// A non-zero WParam is a DC to draw the whole window into, and no paint structure is
			// used in that case.
			if (message.WParam != IntPtr.Zero)
			{
				this.PaintTo(message.WParam);
			}
			else
			{
				if (this.FM)
				{
					this.PL(ref message);
				}
				CD.KC paintStruct;
				IntPtr hdc=CD.A(message.HWnd, out paintStruct);
				DJ clip=global::A.J.M(paintStruct.fr);
				// When clip.J is false nothing is drawn, but CD.yq still follows CD.A.
				if (clip.J)
				{
					DJ bounds=global::A.J.Y(message.HWnd);
					QJ canvas=this.skin.IB(bounds.SB);
					canvas.BB(clip);
					this.DrawGroupBox(canvas, bounds, clip);
					canvas.XB(hdc, clip);
				}
				CD.yq(message.HWnd, ref paintStruct);
			}
			message.Result=IntPtr.Zero;
		}

		private void WmPaintChildBackground(ref Message message)
		{
			// LParam is the GCHandle made by WN.DrawParentBackground; a target that is not a BH is
			// ignored.
			GCHandle gcHandle=(GCHandle)message.LParam;
			BH request=gcHandle.Target as BH;
			if (request!=null)
			{
				this.IP(request);
			}
			// Returns 1 even when nothing was drawn, so WN skips its fallback fill.
			message.Result=new IntPtr(1);
		}

		private void WmPrintClient(ref Message message)
		{
			IntPtr hdc=message.WParam;
			if (hdc!=IntPtr.Zero)
			{
				this.PaintTo(hdc);
			}
			message.Result=IntPtr.Zero;
		}

		private void PaintErasedArea(ref Message message)
		{
			// eraseBounds is filled only by WmEraseBackground while MJ is set; the DC from
			// CD.F(hwnd) goes back through CD.F(hwnd, hdc).
			if (!this.eraseBounds.I)
			{
				IntPtr hdc=CD.F(message.HWnd);
				DJ bounds=global::A.J.Y(message.HWnd);
				QJ canvas=this.skin.IB(bounds.SB);
				canvas.BB(this.eraseBounds);
				this.DrawGroupBox(canvas, bounds, this.eraseBounds);
				canvas.XB(hdc, this.eraseBounds);
				CD.F(message.HWnd, hdc);
			}
		}

		private void PaintTo(IntPtr hdc)
		{
			DJ bounds=global::A.J.Y(base.OJ);
			QJ canvas=this.skin.IB(bounds.SB);
			this.DrawGroupBox(canvas, bounds, bounds);
			canvas.XB(hdc, bounds);
		}

		private void WmEraseBackground(ref Message message)
		{
			if (this.MJ)
			{
				CD.WB clipBox;
				CD.D(message.WParam, out clipBox);
				this.eraseBounds=new DJ(clipBox.eq, clipBox.er, clipBox.es, clipBox.et);
			}
			// Returns 1 without erasing, so the paint handlers alone cover the background.
			message.Result=new IntPtr(1);
		}

		private void WmUpdateUiState(ref Message message)
		{
			int action=global::A.J.K(message.WParam);
			int state=global::A.J.L(message.WParam);
			// Only bit 2 is read: action 1 sets hideAccelerators and action 2 clears it, and the
			// message then still goes to base.QJ.
			if (action==1)
			{
				if ((state & 2)!=0)
				{
					this.hideAccelerators=true;
				}
			}
			else if (action==2 && (state & 2)!=0)
			{
				this.hideAccelerators=false;
			}
			base.QJ(ref message);
		}

		private void WmEnable(ref Message message)
		{
			base.QJ(ref message);
			this.ZJ();
		}

		private void WmMove(ref Message message)
		{
			base.QJ(ref message);
			if (this.skin.LC)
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
				// The cast throws unless value is an H or null.
				this.skin=(H)value;
				base.GJ=value;
			}
		}

		Control R.AK
		{
			get
			{
				return this.backgroundParent;
			}
			set
			{
				this.backgroundParent=value;
			}
		}

		protected override void RJ(bool disposing)
		{
			if (disposing && !this.KJ)
			{
				if (this.captionFont!=null)
				{
					this.captionFont.Dispose();
				}
				this.groupBox.FontChanged-=new EventHandler(OnFontChanged);
				this.skin=null;
				this.groupBox=null;
				this.backgroundParent=null;
			}
			base.RJ(disposing);
		}

		private void DrawGroupBox(QJ canvas, DJ bounds, DJ clip)
		{
			QK state=(QK)(this.groupBox.Enabled ? 0 : 1);
			TI backColor=new TI(this.groupBox.BackColor);
			// With TI.Y or KnownColor.Control, ZL takes the background from backgroundParent when
			// its handle exists and CD.zb accepts it, and otherwise from the GroupBox's parent; a
			// known color (FB) is mapped through the skin, and any other color is filled directly.
			if (backColor.Y || backColor.GB==KnownColor.Control)
			{
				Control control=this.groupBox.Parent;
				if (this.backgroundParent!=null && this.backgroundParent.IsHandleCreated && CD.zb(this.backgroundParent.Handle))
				{
					control=this.backgroundParent;
				}
				this.ZL(canvas, control, bounds, clip);
			}
			else if (backColor.FB)
			{
				canvas.NB(clip, ((D)this.skin).KB(backColor.GB));
			}
			else
			{
				canvas.NB(clip, backColor);
			}
			if (this.groupBox.BackgroundImage!=null)
			{
				this.AM(canvas, bounds, clip, global::A.EJ.J);
			}
			uint flags=272u;
			// ShouldHideAccelerators returns true when underlines should show, so the bit is added
			// only when hideAccelerators is set; under MJ the query is skipped and the bit is
			// never added.
			if (!this.MJ && !this.ShouldHideAccelerators())
			{
				flags |= 1048576u;
			}
			TI foreColor=new TI(this.groupBox.ForeColor);
			this.skin.JC(canvas, this.groupBox.Text, bounds, this.captionFont, flags, foreColor, state, null);
		}

		internal void IP(BH request)
		{
			DJ bounds=global::A.J.Y(base.OJ);
			this.DrawGroupBox(request.G, bounds, request.I);
		}

		private void OnFontChanged(object sender, EventArgs e)
		{
			if (this.captionFont!=null)
			{
				this.captionFont.Dispose();
				this.captionFont=null;
			}
			// captionFont stays null for the default font, and JC then receives null.
			if(this.groupBox.Font!=Control.DefaultFont)
				this.captionFont=new FJ(this.groupBox.Font);
		}

		private bool ShouldHideAccelerators()
		{
			// The first call decides: with system underlining on, it clears hideAccelerators and
			// returns true; otherwise it sends message 295 to the window CD.E gives for OJ and
			// then reads the flag as every later call does.
			if (!this.uiStateQueried)
			{
				if (SystemInformation.MenuAccessKeysUnderlined)
				{
					this.hideAccelerators=false;
					this.uiStateQueried=true;
					return true;
				}
				IntPtr hWnd=CD.E(base.OJ, 2u);
				this.uiStateQueried=true;
				CD.za(hWnd, 295u, global::A.J.I(1, 3), IntPtr.Zero);
			}
			return !this.hideAccelerators;
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			if(this.groupBox.Font!=Control.DefaultFont)
				this.captionFont=new FJ(this.groupBox.Font);
			this.YJ();
		}

		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			if (this.captionFont!=null)
			{
				this.captionFont.Dispose();
				this.captionFont=null;
			}
			this.YJ();
		}
	}
}
