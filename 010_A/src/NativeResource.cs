using System;

namespace A
{
    /// <summary>
    /// Holds a native handle without owning or releasing it.
    /// </summary>
    internal sealed class NativeResource
	{
		private IntPtr handle;

		public NativeResource(uint id)
		{
			// Widening through ulong keeps large ids from being sign-extended.
			this.handle = EG.N(IntPtr.Zero, new IntPtr((long)((ulong)id)));
			GC.SuppressFinalize(this);
		}

		public NativeResource(IntPtr handle)
		{
			this.handle = handle;
			GC.SuppressFinalize(this);
		}

		public IntPtr Handle
		{
			get
			{
				return this.handle;
			}
		}

		// Short name (LN): the icon handle a skinned caption draws.
		public IntPtr B => this.Handle;
	}
}
