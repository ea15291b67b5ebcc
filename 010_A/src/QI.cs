/*
 * Handles three messages in its QJ override and passes the rest to the base. A paint message is
 * drawn through the handler set via GJ; a notification goes to PL first and is then checked for
 * custom draw; the message WM_SUPPRESS gets a result of 1. GJ must hold a ZE before paint or
 * custom-draw messages arrive, since both read oHandler.
 */
namespace A
{
	using System;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;

	internal sealed class QI : a
	{
		private const int WM_PAINT = 15;
		private const int WM_NOTIFY = 78;
		private const int WM_SUPPRESS = 14597;
		private const int NM_CUSTOMDRAW = -12;

		private ZE oHandler;
		public QI(IntPtr handle) : base(handle) {}
		protected override void QJ(ref N message)
		{
			switch (message.ac)
			{
				case WM_PAINT:
					UM(ref message);
					break;

				case WM_NOTIFY:
					this.NL(ref message);
					break;

				case WM_SUPPRESS:
					LU(ref message);
					break;

				default:
					base.QJ(ref message);
					break;
			}
		}
		/// <summary>
		/// Draws only when the region built from bs.fr has J set. The paint data is handed to CD.yq
		/// and the result set to zero whether or not anything was drawn.
		/// </summary>
		private void UM(ref N message)
		{
			CD.KC bs;
			IntPtr value = CD.A(message.A, out bs);
			DJ cj = J.M(bs.fr);
			if (cj.J)
			{
				DJ cj2 = J.Y(message.A);
				QJ qj = oHandler.IB(cj2.SB);
				qj.Y(value);
				qj.NB(cj, oHandler.AC);
				qj.Z(value);
			}
			CD.yq(message.A, ref bs);
			message.D = IntPtr.Zero;
		}
		private void NL(ref N message)
		{
			this.PL(ref message);
			CD.TC bg = (CD.TC)Marshal.PtrToStructure(message.B, typeof(CD.TC));
			if (bg.hc == NM_CUSTOMDRAW && bg.A != System.IntPtr.Zero)
			{
				this.IM(ref message);
			}
		}
		private void IM(ref N message)
		{
			CD.TC bg = (CD.TC)Marshal.PtrToStructure(message.B, typeof(CD.TC));
			if (bg.hc == NM_CUSTOMDRAW)
			{
				// Reads the same pointer again as the larger UC layout, and acts only when hd is 1
				// and both he and hf.A are nonzero.
				CD.UC bi = (CD.UC)Marshal.PtrToStructure(message.B, typeof(CD.UC));
				if (bi.hd == 1 && bi.he != System.IntPtr.Zero && bi.hf.A != 0)
					CD.A(bi.he, ref bi.hf, oHandler.AC.H);
			}
		}
		private void LU(ref N message)
		{
			message.D = new IntPtr(1);
		}
		public override object GJ
		{
			get
			{
				return this.oHandler;
			}
			set
			{
				this.oHandler = (ZE) value;
				base.GJ = value;
			}
		}
		protected override void RJ(bool ap)
		{
			if (ap && !this.KJ)
			{
				this.oHandler = null;
			}
			base.RJ(ap);
		}
		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
		}
	}
}
