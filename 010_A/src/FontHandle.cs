/*
 * Wraps a native font handle and tracks whether the wrapper owns it. Handles flagged as stock are
 * shared and never passed to EG.C, while other handles are released once, by Dispose or by the
 * finalizer. Constructors that fail to build a font fall back to the handle from EG.H(17) and flag
 * it as stock. Clone shares stock handles but copies owned ones into a new native font.
 */
namespace A
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	internal sealed class FontHandle : System.IDisposable, System.ICloneable
	{
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		
		internal void Dispose(bool dispose)
		{
			if( !dispose )
			{
				// the object is being garbage collected.  kill the handle
				if( !isStock && handle != IntPtr.Zero )
					EG.C(handle);
			}
			else
			{
				// the object is being disposed from user code
				if( !disposed )
				{
					// free the Handle of this object
					if( !isStock && handle != IntPtr.Zero )
						EG.C(handle);

					// Zeroing the handle and setting disposed makes any later Dispose call a
					// no-op, so the handle is released at most once.
					handle = IntPtr.Zero;
					disposed = true;
				}
			}
		}
		

		public object Clone()
		{
			// A stock handle is shared; any other handle is copied into a new native font.
			return new FontHandle( this );
		}		

		public bool IsDisposed
		{
			get{ return disposed; }
		}		

		public IntPtr Handle
		{
			get{ return handle; }
		}		

		public static FontHandle MenuFont
		{
			get{ return menuFont; }
		}	

		public static FontHandle DefaultGuiFont
		{
			get{ return defaultGuiFont; }
		}	

		public static FontHandle DefaultFont
		{
			get{ return defaultFont; }
		}	
		

		private static FontHandle defaultFont;
		private static FontHandle defaultGuiFont;
		private static FontHandle menuFont;		

		/// <summary>
		/// The three shared instances are built once for the type. DefaultGuiFont wraps the
		/// EG.H(17) handle as stock, so disposing it never releases that handle.
		/// </summary>
		static FontHandle()
		{
			defaultGuiFont = new FontHandle( EG.H( 17 ) );
			defaultFont = new FontHandle( SystemFonts.DefaultFont );
			menuFont = new FontHandle( SystemInformation.MenuFont );
		}

		private FontHandle( FontHandle source )
		{
			isStock = source.isStock;
			if( isStock || source.handle == IntPtr.Zero )
				this.handle = source.handle;
			else
				using( System.Drawing.Font obj = System.Drawing.Font.FromHfont( source.handle ) )
					this.handle = obj.ToHfont();
		}
		

		/// <summary>
		/// A handle passed in here is flagged stock, so this wrapper never releases it and the
		/// caller keeps ownership.
		/// </summary>
		public FontHandle( IntPtr Handle )
		{
			this.handle = Handle;
			isStock = true;
		}
			

		public FontHandle( Font font )
		{
			try
			{
				this.handle = font.ToHfont();
			}
			catch
			{
				// If EG.H also returns zero, isStock stays false, but both Dispose paths skip zero
				// handles anyway.
				this.handle = EG.H( 17 );
				if( this.handle != IntPtr.Zero )
					isStock = true;
			}
		}
		

		public FontHandle( string Name, float Size, System.Drawing.FontStyle Style )
		{
			try
			{
				using( System.Drawing.Font obj = new System.Drawing.Font( Name, Size, Style ) )
				{
					this.handle = obj.ToHfont();
				}
			}
			catch
			{
				this.handle = EG.H( 17 );
				if( this.handle != IntPtr.Zero )
					isStock = true;
			}
		}
		

		~FontHandle()
		{
			Dispose(false);
		}

		private IntPtr handle;
		private bool isStock;
		private bool disposed;

		// Short names (FJ), as the renderer and the skins call them.
		public IntPtr I => Handle;
		public static FontHandle J => MenuFont;
		public static FontHandle L => DefaultFont;
	}
}
