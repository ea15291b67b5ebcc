/*
 * Adapts a PrintPreviewControl to NB with an LH. When the handle is created, it classifies the
 * window's border from its style bits. UK maps that class to a border width and reads the
 * scroll-bar flags, SK paints the border through the handler, and EL keeps the WS_VSCROLL or
 * WS_HSCROLL style bit in step with each scroll object's visibility.
 */
namespace A
{
	using System;
	using System.Windows.Forms;

	internal sealed class RI : NB
	{
		private const int GWL_STYLE = -16;
		private const int GWL_EXSTYLE = -20;
		private const int WS_EX_CLIENTEDGE = 0x200;
		private const int WS_EX_STATICEDGE = 0x20000;
		private const int WS_BORDER = 0x800000;
		private const int WS_VSCROLL = 0x200000;
		private const int WS_HSCROLL = 0x100000;

		private PrintPreviewControl printPreviewControl;
		private F oHandler;
		private GH borderStyle;

		public RI(PrintPreviewControl printPreviewControl) : base(printPreviewControl, new LH())
		{
			this.printPreviewControl = printPreviewControl;
		}
		protected override void QJ(ref Message message)
		{
			base.QJ(ref message);
		}
		public override void FJ()
		{
			base.FJ();
		}
		public override bool LJ { get	{ return true; } }
		public override object GJ
		{
			get { return this.oHandler; }
			set
			{
				this.oHandler = (F) value;
				base.GJ = value;
			}
		}
		protected override void RJ(bool ap)
		{
			if (ap && !this.KJ)
			{
				this.printPreviewControl = null;
				this.oHandler = null;
			}
			base.RJ(ap);
		}
		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			int num;
			num = global::A.J.D(this.OJ, GWL_STYLE);
			int num2 = global::A.J.D(this.OJ, GWL_EXSTYLE);
			// The order of precedence is client edge, then static edge, then WS_BORDER, else GH.A,
			// so a window with both edge bits counts as GH.C.
			if ((num2 & WS_EX_CLIENTEDGE) != 0)
				borderStyle = GH.C;
			else if ((num2 & WS_EX_STATICEDGE) != 0)
				borderStyle = GH.D;
			else if ((num & WS_BORDER) != 0)
				borderStyle = GH.B;
			else
				borderStyle = GH.A;
			this.UL();
		}
		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			this.UL();
		}
		protected override void UK(KH ap)
		{
			base.UK(ap);
			int @int = global::A.J.D(this.OJ, GWL_STYLE);
			ap.JD.HE	= (@int & WS_VSCROLL) != 0;
			ap.HD.HE	= (@int & WS_HSCROLL) != 0;
			if (borderStyle == GH.C)
				ap.OD = 2;
			else if (borderStyle == GH.D)
				ap.OD = 1;
			else if (borderStyle == GH.B)
				ap.OD = 1;
			else
				ap.OD = 0;
		}
		protected override void SK(QJ ap, DJ cj, IntPtr handle)
		{
			if (borderStyle != GH.A)
				this.oHandler.VB(ap, cj, borderStyle);
			base.SK(ap, cj, handle);
		}
		protected override void EL(MH ap)
		{
			if (!this.XO)
			{
				// A scroll object is visible only when VD is above zero and no more than UD; VD 0
				// hides it, and VD 5 with UD 10 shows it. The style is rewritten and UL called
				// only when this differs from the current HE, and nothing happens while XO is
				// true.
				bool flag = ap.VD > 0 && ap.VD <= ap.UD;
				if (flag != ap.HE)
				{
					ap.HE = flag;
					int num = (ap.SD == SG.B) ? WS_VSCROLL : WS_HSCROLL;
					int num2 = global::A.J.D(this.OJ, GWL_STYLE);
					if (flag)
						num2 |= num;
					else
						num2 &= ~num;
					global::A.J.G(this.OJ, GWL_STYLE, num2);
					this.UL();
				}
			}
		}
	}
}
