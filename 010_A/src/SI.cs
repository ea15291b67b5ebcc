/*
 * Owns a brush handle made by EG.F from a TI's packed colour and releases it through EG.C. Dispose
 * frees it once and marks the object disposed. Clone makes a second brush of the same colour, so
 * each copy owns its own handle.
 */
namespace A
{
	using System;
	internal sealed class SI : IDisposable, ICloneable
	{
		private IntPtr brush;
		private TI oColor;
		private bool disposed;
		private SI(SI ap)
		{
			oColor = ap.oColor;
			brush = EG.F(0, 1, oColor.Z);
		}
		public SI(TI ap)
		{
			oColor = ap;
			brush = EG.F(0, 1, ap.Z);
		}
		public SI(System.Drawing.Color ap)
		{
			oColor = new TI(ap);
			brush = EG.F(0, 1, oColor.Z);
		}
		public SI(int ap)
		{
			oColor = new TI(ap);
			brush = EG.F(0, 1, ap);
		}
		~SI()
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
			if (!ap)
			{
				if (brush != IntPtr.Zero)
					EG.C(brush);
			}
			else if (!this.disposed)
			{
				if (brush != IntPtr.Zero)
					EG.C(brush);

				brush = IntPtr.Zero;
				this.disposed = true;
			}
		}
		public object Clone()
		{
			return new SI(this);
		}
		public bool E
		{
			get
			{
				return this.disposed;
			}
		}
		public TI F
		{
			get
			{
				return oColor;
			}
		}
		public IntPtr G
		{
			get
			{
				return brush;
			}
		}
	}
}
