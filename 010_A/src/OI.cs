/*
 * Owns one CO and an optional array of CO, and the constructors point each one's ZE at the main
 * CO. Dispose frees all of them once and nulls the references, while the finalizer path calls
 * D(false), which releases nothing.
 */
namespace A
{
	using System;
	internal sealed class OI : IDisposable
	{
		private CO oBitmap;
		private CO[] oStripe;
		private bool disposed;
		public OI(CO ap)
		{
			this.oBitmap = ap;
			this.oBitmap.ZE = ap;
		}
		public OI(CO ap, CO[] aq)
		{
			this.oBitmap = ap;
			this.oBitmap.ZE = ap;
			this.oStripe = aq;
			// aq must not be null, because its Length is read.
			for(int i=0; i<oStripe.Length; i++)
				oStripe[i].ZE = this.oBitmap;
		}
		~OI()
		{
			this.D(false);
		}
		public void Dispose()
		{
			this.D(true);
			GC.SuppressFinalize(this);
		}
		internal void D(bool ap)
		{
			if(ap && !disposed)
			{
				this.oBitmap.Dispose();
				if(oStripe != null)
					for (int i = 0; i < oStripe.Length; ++i)
						if (oStripe[i] != null)
						{
							oStripe[i].Dispose();	
							oStripe[i] = null;
						}
				this.oBitmap = null;
				oStripe = null;
				disposed = true;
			}
		}
		public CO E
		{
			get
			{
				return oBitmap;
			}
		}
		public CO[] F
		{
			get
			{
				return oStripe;
			}
		}
	}
}
