namespace A
{
	using System;
	using System.Drawing;

	internal sealed class BrushHandle : System.IDisposable, System.ICloneable
	{
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		
		/// <summary>
		/// After Dispose, SuppressFinalize keeps this from running again with false.
		/// </summary>
		internal void Dispose(bool dispose)
		{
			if( !dispose )
			{
				// the object is being garbage collected.  kill the handle
				if( handle != IntPtr.Zero )
					EG.C(handle);
			}
			else
			{
				// the object is being disposed from user code
				if( !disposed )
				{
					// free the Handle of this object
					EG.C(handle);

					handle = IntPtr.Zero;
					disposed = true;
				}
			}
		}
		

		public object Clone()
		{
			// Unlike FontHandle, each copy gets its own native brush built from the same source, so
			// copies are released independently.
			return new BrushHandle( this );
		}		
		

		public bool IsDisposed
		{
			get{ return disposed; }
		}		
		

		public TI Color
		{
			get{ return color; }
		}		
		

		public IntPtr Handle
		{
			get{ return handle; }
		}
		

		public BrushHandle( TI NewCol )
		{
			this.color = NewCol;
			this.handle = EG.G( this.color.Z );
		}
		

		public BrushHandle( System.Drawing.Color NewCol )
		{
			this.color = new TI( NewCol );
			this.handle = EG.G( this.color.Z );
		}
		

		public BrushHandle( int RefCol )
		{
			this.color = new TI( RefCol );
			this.handle = EG.G( RefCol );
		}
		

		public BrushHandle( RJ pattern )
		{
			// Pattern brushes keep TI.N as their color; only the handle reflects the bitmap.
			this.color = TI.N;
			this.pattern = pattern;
			this.handle = EG.F( pattern.FB );
		}

		public  static BrushHandle Default = new BrushHandle( TI.R );

		private BrushHandle( BrushHandle source )
		{
			this.color = source.color;
			this.pattern = source.pattern;
			if( this.pattern != null )
				this.handle = EG.F( this.pattern.FB );
			else
				this.handle = EG.G( this.color.Z );
		}

		~BrushHandle()
		{
			Dispose(false);
		}

		private IntPtr handle;
		private TI color;
		private RJ pattern;
		private bool disposed;	

		// Short names (GJ), as the renderer and the skins call them.
		public static BrushHandle D => Default;
		public TI G => Color;
		public IntPtr H => Handle;
	}
}
