/*
 * Subclasses a native button window and paints it through an IE skin. QJ keeps focus, text, hover
 * and pressed state and the UI-state flags current from window messages, and WmPaint turns them
 * into an OK state for the skin. When skin.LC is set, the parent window is asked through message
 * 14592 to draw the background under the button, and a fill color is used if no one answers.
 */
using System;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Windows.Forms.Layout;
using System.Windows.Forms.VisualStyles;
using Microsoft.Win32;
namespace A
{
	internal sealed class WN : a
	{
		private const int WmMouseMove = 512;

		private IE skin;

		private LG buttonState;

		private DJ textBounds;

		private string text;

		private bool hideAccelerators;

		private bool hideFocus;

		private bool focused;

		private bool trackingMouseLeave;

		public WN(IntPtr handle) : base(handle)
		{
			this.hideAccelerators=true;
		}

		public override object GJ
		{
			get
			{
				return this.skin;
			}
			set
			{
				this.skin=(IE)value;
				base.GJ=value;
			}
		}

		protected override void QJ(ref a.N message)
		{
			switch (message.ac)
			{
			case 7:
				this.WmSetFocus(ref message);
				return;
			case 8:
				this.WmKillFocus(ref message);
				return;
			case 10:
				this.WmEnable(ref message);
				return;
			case 12:
				this.WmSetText(ref message);
				return;
			case 15:
				this.WmPaint(ref message);
				return;
			case 20:
				this.WmEraseBackground(ref message);
				return;
			case 243:
				this.BmSetState(ref message);
				return;
			case 296:
				this.WmUpdateUiState(ref message);
				return;
			case 512:
				this.OnMouseMove(ref message);
				return;
			case 675:
				this.WmMouseLeave(ref message);
				return;
			}
			base.QJ(ref message);
		}

		private void WmPaint(ref a.N message)
		{
			CD.KC paintStruct;
			IntPtr hdc=CD.A(message.A, out paintStruct);
			DJ clip=J.M(paintStruct.fr);
			if (clip.J)
			{
				DJ bounds=J.Y(message.A);
				QJ canvas=this.skin.IB(bounds.SB);
				canvas.BB(clip);
				// Checked in priority order: style bit 134217728, then pressed, then hover, then
				// focus or style bit 1, else OK.A; without that style bit, a button both hovered
				// and pressed is drawn as OK.C.
				int style=J.D(message.A, -16);
				OK state;
				if ((style & 134217728)!=0)
				{
					state=OK.D;
				}
				else if ((this.buttonState & LG.C)!=0)
				{
					state=OK.C;
				}
				else if ((this.buttonState & LG.B)!=0)
				{
					state=OK.B;
				}
				else if (this.focused || (style & 1)!=0)
				{
					state=OK.E;
				}
				else
				{
					state=OK.A;
				}
				if (this.skin.LC)
				{
					this.DrawParentBackground(canvas, bounds, clip);
				}
				this.skin.WB(canvas, bounds, state);
				uint flags=272u;
				if (this.hideAccelerators)
				{
					flags |= 1048576u;
				}
				flags |= 5u;
				if (this.text!=null)
				{
					this.textBounds=bounds;
					this.skin.NC(canvas, this.text, bounds, null, flags, TI.N, state);
				}
				// The focus drawing runs even when text is null, while textBounds is updated only
				// when there is text.
				if (this.focused && !this.hideFocus)
				{
					this.skin.PC(canvas, this.text, bounds, null, flags);
				}
				canvas.XB(hdc, clip);
			}
			CD.yq(message.A, ref paintStruct);
			message.D=IntPtr.Zero;
		}

		private void WmSetText(ref a.N message)
		{
			// Base runs first, then the string is read from the lParam pointer and cached for
			// painting.
			base.QJ(ref message);
			this.text=Marshal.PtrToStringAuto(message.B);
			this.ZJ();
			message.D=new IntPtr(1);
		}

		private void WmUpdateUiState(ref a.N message)
		{
			int action=J.K(message.C);
			int state=J.L(message.C);
			// Action 1 sets and action 2 clears hideAccelerators for bit 2 and hideFocus for bit
			// 1; other actions change neither flag.
			if (action==1)
			{
				if ((state & 2)!=0)
				{
					this.hideAccelerators=true;
				}
				if ((state & 1)!=0)
				{
					this.hideFocus=true;
				}
			}
			else if (action==2)
			{
				if ((state & 2)!=0)
				{
					this.hideAccelerators=false;
				}
				if ((state & 1)!=0)
				{
					this.hideFocus=false;
				}
			}
			base.QJ(ref message);
		}

		private void WmEnable(ref a.N message)
		{
			base.QJ(ref message);
			this.ZJ();
		}

		private void WmEraseBackground(ref a.N message)
		{
			// Returns 1 without calling base, leaving the background to WmPaint.
			message.D=new IntPtr(1);
		}

		private void WmSetFocus(ref a.N message)
		{
			base.QJ(ref message);
			this.focused=true;
		}

		private void WmKillFocus(ref a.N message)
		{
			base.QJ(ref message);
			this.focused=false;
		}

		private void OnMouseMove(ref a.N message)
		{
			base.QJ(ref message);
			// Hover is set only on the first move after the state was reset, and pressed is added
			// only if the lowest bit of J.p(wParam) is set.
			if (this.buttonState==0)
			{
				this.buttonState=LG.B;
				if ((J.p(message.C) & 1)!=0)
				{
					this.buttonState |= LG.C;
				}
				this.YJ();
			}
			if (!this.trackingMouseLeave)
			{
				CD.IC trackEvent=default(CD.IC);
				// This is a TRACKMOUSEEVENT, sized for the process, with TME_LEAVE (2). It is requested
				// once, and WM_MOUSELEAVE (675) clears the flag so tracking is set up again.
				trackEvent.A=(uint)Marshal.SizeOf(typeof(CD.IC));
				trackEvent.fp=message.A;
				trackEvent.B=2u;
				trackEvent.C=0u;
				CD.A(ref trackEvent);
				this.trackingMouseLeave=true;
			}
		}

		private void BmSetState(ref a.N message)
		{
			base.QJ(ref message);
			// A value of 1 from J.p(wParam) sets the pressed bit, and any other value clears it.
			if (J.p(message.C)==1)
			{
				this.buttonState |= LG.C;
			}
			else
			{
				this.buttonState &= ~LG.C;
			}
			this.ZJ();
		}

		private void WmMouseLeave(ref a.N message)
		{
			// Drops both hover and pressed, and does not pass the message to base.
			this.buttonState=LG.A;
			this.trackingMouseLeave=false;
			this.YJ();
		}

		protected override void RJ(bool disposing)
		{
			if (disposing && !this.KJ)
			{
				this.skin=null;
				this.text=null;
			}
			base.RJ(disposing);
		}

		private void DrawParentBackground(QJ canvas, DJ bounds, DJ clip)
		{
			IntPtr parent=CD.zf(base.OJ);
			// The BH carrying the canvas and clip travels to the parent as a GCHandle in lParam,
			// where VN.WmPaintChildBackground draws into it; the handle is freed as soon as CD.za
			// returns.
			BH request=new BH(canvas, base.OJ, clip);
			GCHandle gCHandle=GCHandle.Alloc(request);
			IntPtr handled=CD.za(parent, 14592u, IntPtr.Zero, (IntPtr)gCHandle);
			gCHandle.Free();
			// A zero result means no parent drew, so the clip is filled with EH.H when any of
			// VH.T, VH.U or VH.V holds, and with skin.LB otherwise.
			if (handled==IntPtr.Zero && this.skin!=null)
			{
				if (VH.T || VH.U)
				{
					canvas.NB(clip, EH.H);
					return;
				}
				if (VH.V)
				{
					canvas.NB(clip, EH.H);
					return;
				}
				canvas.NB(clip, this.skin.LB);
			}
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			this.text=J.Q(handle);
			// Text and focus start from the window's current values instead of waiting for
			// messages.
			this.focused=(CD.ze()==base.OJ);
		}
	}
}
