/*
 * Holds a native handle, either given directly or obtained from EG.M with a numeric id;
 * finalization is suppressed.
 */
using System;

namespace A
{
	internal sealed class V
	{
		private IntPtr handle;

		public V(uint id)
		{
			this.handle = EG.M(IntPtr.Zero, new IntPtr((long) id));
			GC.SuppressFinalize(this);
		}

		public V(IntPtr handle)
		{
			this.handle = handle;
			GC.SuppressFinalize(this);
		}
		
		public IntPtr B {
			get { return this.handle; }
		}
	}
}
