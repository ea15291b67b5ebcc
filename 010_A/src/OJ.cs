using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace A
{
	using System;
	using System.Runtime.InteropServices;
	using System.Drawing;

	/// <summary>
	/// Bitmap and colour helpers that brighten or hue-shift using 8.8 fixed-point multipliers.
	/// </summary>
	internal sealed class OJ
	{
		private const int Midpoint = 128;

		public OJ()
		{
		}

		/// <summary>
		///		Brightens the pixels of a bitmap.
		/// </summary>
		public static void A(RJ source, RJ target, TI maskColor, int brightness)
		{
			// Create new color array
			int bitmapArea = source.CB * source.DB;
			int bitmapBytes = bitmapArea * 4;
			AE[] colorBuffer = new AE[bitmapArea];

			// The buffer is pinned so EG.G and EG.I can write and read it by address; it is freed
			// at the end, but an exception in between leaves it pinned.
			System.Runtime.InteropServices.GCHandle pinnedColorArray = ZQ.A(colorBuffer, GCHandleType.Pinned);
			IntPtr pinnedColors = VT.A(ref pinnedColorArray);

			// Come colors as transparent?
			if (source.AB)
			{
				// When the source has AB set, TI.N becomes the mask colour.
				maskColor = TI.N;
			}
			
			// Calculate color multiplicator
			int brightenMultiplicator = (200 + brightness << 8) / 200;

			// Retrieve all pixel colors
			if (EG.G(source.FB, bitmapBytes, pinnedColors) > 0)
			{
				
				// Process all pixel colors
				AE cCompareColor = new AE(maskColor.EB, maskColor.DB, maskColor.CB);
				
				for (int i = 0; i < bitmapArea; i++)
				{
					AE nColor = colorBuffer[i];
					
					// Skip irrelevant colors
					if (!maskColor.X)
					{
						if (!AE.Q(nColor, cCompareColor))
						{
							continue;
						};
					};

					// Brighten!
					if (brightness != 0)
					{
						nColor.CB = (byte)UT.A((nColor.CB * brightenMultiplicator) >> 8, 255);
						nColor.BB = (byte)UT.A((nColor.BB * brightenMultiplicator) >> 8, 255);
						nColor.AB = (byte)UT.A((nColor.AB * brightenMultiplicator) >> 8, 255);
						colorBuffer[i] = nColor;
					};
				};

				// Store pixel colors
				IntPtr nWritten = EG.I(target.FB, bitmapBytes, pinnedColors);
			};


			XQ.A(ref pinnedColorArray);
		}

		public static void B(RJ source, RJ target, TI maskColor, int hue, int lightness, int brightness, bool isActive, bool isSystem)
		{
			// Create new color array
			int bitmapArea = source.CB * source.DB;
			int bitmapBytes = bitmapArea * 4;
			AE[] colorBuffer = new AE[bitmapArea];

			System.Runtime.InteropServices.GCHandle pinnedColorArray = ZQ.A(colorBuffer, GCHandleType.Pinned);
			IntPtr pinnedColors = VT.A(ref pinnedColorArray);

			// Come colors as transparent?
			if (source.AB)
			{
				maskColor = TI.N;
			}

			// Calculate color multiplicators
			int lightenMultiplicator = (100 + lightness << 8) / 100;
			int brightenMultiplicator = (200 + brightness << 8) / 200;

			// Retrieve all pixel colors
			if (EG.G(source.FB, bitmapBytes, pinnedColors) > 0)
			{
				
				// Process all pixel colors
				AE cCompareColor = new AE(maskColor.EB, maskColor.DB, maskColor.CB);
				
				for (int i = 0; i < bitmapArea; i++)
				{
					AE nColor = colorBuffer[i];
					
					// Skip irrelevant colors
					if (!maskColor.X)
					{
						if (!AE.Q(nColor, cCompareColor))
						{
							continue;
						};
					};
									
					// Convert color to hsb
					JO nHSBColor = nColor.R();

					// Is active or hover state?
					if (isActive == true) 
					{
						// Active pixels take a fixed hue of 180 + hue; system pixels are shifted
						// by hue; others are replaced by hue.
						nHSBColor.AB = 180 + hue;

						// Must be inverted?
						if(nHSBColor.Y) {
							// When Y is set, BB becomes 255 - CB on the HSB colour.
							nHSBColor.BB = 255 - nHSBColor.CB;
						}
							
					}

					// System color?
					else if (isSystem == true)
					{
						nHSBColor.AB = nHSBColor.AB + hue;
					}

					// Invalid color?
					else
					{
						nHSBColor.AB = hue;
					}

					// Lighten up the pixel color
					if (lightness != 0) 
					{
						// Lightening multiplies BB with no upper clamp.
						nHSBColor.BB = (nHSBColor.BB * lightenMultiplicator) >> 8;
					}

					// Save color
					nColor = nHSBColor.V();

					// Brighten!
					if (brightness != 0)
					{
						nColor.CB = (byte)UT.A((nColor.CB * brightenMultiplicator) >> 8, 255);
						nColor.BB = (byte)UT.A((nColor.BB * brightenMultiplicator) >> 8, 255);
						nColor.AB = (byte)UT.A((nColor.AB * brightenMultiplicator) >> 8, 255);
					};
					
					// Save color
					colorBuffer[i] = nColor;
				};

				// Store pixel colors
				IntPtr nWritten = EG.I(target.FB, bitmapBytes, pinnedColors);
			};

			
			XQ.A(ref pinnedColorArray);
		} 
		
		/// <summary>
		///		Brightens a system color.
		/// </summary>
		public static TI A(TI color, int brightness) 
		{
			TI nColor = color;

			// Color isn't transparent?
			if(color.X == false) {

				// Ignore multiplicator
				if(brightness != 0) {

					// Calculate color multiplicator
					int nMultiplicator = (200 + brightness << 8) / 200;

					int nRed = UT.A(((color.EB * nMultiplicator) >> 8) , 255);
					int nGreen = UT.A(((color.DB * nMultiplicator) >> 8) , 255);
					int nBlue = UT.A(((color.CB * nMultiplicator) >> 8) , 255);
					nColor = new TI(nRed, nGreen, nBlue);
				}
			}

			// Return converted color
			return nColor;
		}

		/// <summary>
		///		Converts the state color by HSB with the given properties.
		/// </summary>
		public static TI B(TI color, int hue, int lightness, int brightness, bool isActive, bool isSystem)
		{
			TI nColor = color;
		
			// Color isn't transparent?
			if (color.X == false) 
			{	
				// Calculate color multiplicators
				int nLightenMultiplicator = (100 + lightness << 8) / 100;
				int nBrightenMultiplicator = (200 + brightness << 8) / 200;

				// Convert color to hsb
				JO nHSBColor = new JO((byte) 255, color.EB, color.DB, color.CB);

				// Active or hover state?
				if(isActive == true) {

					nHSBColor.AB = 180 + hue;

					// Must be inverted?
					if(nHSBColor.Y) {
						nHSBColor.BB = 255 - nHSBColor.CB;
					}
				}

				// System color?
				else if(isSystem == true) {
					nHSBColor.AB = nHSBColor.AB + hue;

				}

				// Invalid color
				else {
					nHSBColor.AB = hue;
				}

				// Lighten up the state pixel color
				if(lightness != 0) {
					nHSBColor.BB = (nHSBColor.BB * nLightenMultiplicator) >> 8;
				}

				// Convert back to rgb
				nColor = new TI((int)nHSBColor.X & 0x00FFFFFF);

				// Brighten!
				if (brightness != 0)
				{
					int nRed = (byte)UT.A((nColor.EB * nBrightenMultiplicator) >> 8, 255);
					int nGreen = (byte)UT.A((nColor.DB * nBrightenMultiplicator) >> 8, 255);
					int nBlue = (byte)UT.A((nColor.CB * nBrightenMultiplicator) >> 8, 255);
					nColor = new TI(nRed, nGreen, nBlue);
				};
			}
			
			return nColor;
		}
	}
}
