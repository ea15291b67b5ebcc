/*
 * Draws drop shadows from three images embedded in the assembly and lends out one shared drawing
 * buffer. The images are loaded on the first draw call. S picks the image: 0 draws nothing, 2 and
 * 3 pick the medium and large images, and any other value picks the small one. Both draw methods
 * stretch the chosen image over the bounds with the given margins, and the public one can fill a
 * background color first. Disposing releases the images and drops the buffer; the finalizer does
 * no work.
 */
using TelsaNex.Drawing;
using System;
using System.Drawing;
using System.Reflection;

namespace A
{
	internal sealed class Z : Y, IDisposable
	{
		private const int ShadowExtent = 20;
		private const int ShadowNone = 0;
		private const int ShadowSmall = 1;
		private const int ShadowMedium = 2;
		private const int ShadowLarge = 3;
		private RJ smallShadow;
		private RJ mediumShadow;
		private RJ largeShadow;
		private QJ buffer;
		private Boolean imagesLoaded;
		private int shadowLevel;
		private Boolean disposed;

		public Z(QJ buffer)
		{
			this.buffer = buffer;
			// Level 1 selects the small shadow until S is changed.
			this.shadowLevel = 1;
		}

		~Z()
		{
			this.Q(false);
		}

		void Y.N(QJ target, DJ bounds, Margins margins, WK options)
		{
			if (!this.imagesLoaded)
			{
				this.LoadShadowImages();
				// Set even when no images were found, so loading is never tried again and later
				// draws do nothing.
				this.imagesLoaded = true;
			}
			if (this.shadowLevel != 0)
			{
				RJ bitmap;
				if (this.shadowLevel == 3)
				{
					bitmap = this.largeShadow;
				}
				else if (this.shadowLevel == 2)
				{
					bitmap = this.mediumShadow;
				}
				else
				{
					bitmap = this.smallShadow;
				}
				if (bitmap != null)
				{
					target.ZB(bitmap, bounds, new DJ(bitmap.BB), margins, true);
				}
			}
		}

		QJ Y.M(Size size)
		{
			// Every call resizes and returns the same buffer instance, so a caller must be done
			// with it before the next call.
			this.buffer.CC = size;
			this.buffer.AB();
			return this.buffer;
		}

		public void Dispose()
		{
			this.Q(true);
			GC.SuppressFinalize(this);
		}

		internal void Q(bool disposing)
		{
			// Images are released only by an explicit Dispose, and a second call does nothing.
			if (disposing && !this.disposed)
			{
				if (this.smallShadow != null)
				{
					this.smallShadow.Dispose();
				}
				if (this.mediumShadow != null)
				{
					this.mediumShadow.Dispose();
				}
				if (this.largeShadow != null)
				{
					this.largeShadow.Dispose();
				}
				this.smallShadow = null;
				this.mediumShadow = null;
				this.largeShadow = null;
				this.buffer = null;
				this.disposed = true;
			}
		}

		public void N(QJ target, DJ bounds, Margins margins, Color background, WK options)
		{
			if (!this.imagesLoaded)
			{
				this.LoadShadowImages();
				this.imagesLoaded = true;
			}
			if (this.shadowLevel != 0)
			{
				RJ bitmap;
				if (this.shadowLevel == 3)
				{
					bitmap = this.largeShadow;
				}
				else if (this.shadowLevel == 2)
				{
					bitmap = this.mediumShadow;
				}
				else
				{
					bitmap = this.smallShadow;
				}
				if (bitmap != null)
				{
					// Color.Empty skips the fill, so whatever is already in the target stays under
					// the shadow.
					if (!background.IsEmpty)
					{
						target.NB(bounds, background);
					}
					target.ZB(bitmap, bounds, new DJ(bitmap.BB), margins, 0xff, true);
				}
			}
		}
		
		private void LoadShadowImages()
		{
			Assembly executingAssembly = Assembly.GetExecutingAssembly();
			string[] manifestResourceNames = executingAssembly.GetManifestResourceNames();
			for (int i = 0; i < manifestResourceNames.Length; i++)
			{
				// Names are matched by their ending, ignoring case, so the resource's namespace
				// prefix does not matter.
				if (manifestResourceNames[i].EndsWith("Shadow1.png", StringComparison.OrdinalIgnoreCase))
				{
					this.smallShadow = new RJ(executingAssembly.GetManifestResourceStream(manifestResourceNames[i]));
				}
				else if (manifestResourceNames[i].EndsWith("Shadow2.png", StringComparison.OrdinalIgnoreCase))
				{
					this.mediumShadow = new RJ(executingAssembly.GetManifestResourceStream(manifestResourceNames[i]));
				}
				else if (manifestResourceNames[i].EndsWith("Shadow3.png", StringComparison.OrdinalIgnoreCase))
				{
					this.largeShadow = new RJ(executingAssembly.GetManifestResourceStream(manifestResourceNames[i]));
				}
			}
		}
		
		public int S {
			get { return this.shadowLevel; }
			set { this.shadowLevel = value; }
		}
	}
}
