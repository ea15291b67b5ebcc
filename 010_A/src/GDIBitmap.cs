using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;

namespace A
{
    /// <summary>
    /// Wraps a GDI bitmap handle together with its size, transparency information and original .png bytes.
    /// </summary>
    internal sealed class GdiBitmap : IDisposable, ICloneable
    {
        /// <summary>
        /// Only the low 24 colour bits survive this mask, so colour comparisons ignore whatever
        /// alpha byte a pixel carries.
        /// </summary>
        private const int TransparentMask = 0x00ffffff; // the transparent mask (alpha is zero)
        /// <summary>
        /// A pixel is fully opaque only when all eight alpha bits are set; anything less counts as
        /// partial alpha.
        /// </summary>
        private const int OpaqueMask = unchecked((int)0xff000000); // the opaque mask (alpha is 0xff)
        /// <summary>
        /// Pixels whose colour bits equal this value are treated as colour-keyed transparent pixels
        /// by IsAlphaBitmap.
        /// </summary>
        private const int ShadowMask = 0x00ff00ff; // the shadow mask
        /// <summary>
        /// Every pixel buffer here is an int array of Width*Height entries and reads or writes
        /// Width*Height*4 bytes, which only holds at 32 bits per pixel.
        /// </summary>
        private const int BitsPerPixel = 32;

        private IntPtr hBitmap;
        private byte[] pngBytes;
        private Size size;
        private bool hasTransparent;
        private bool hasTrueAlpha;
        private IntPtr bits;
        private bool disposed;

        /// <summary>
        /// Private copy constructor for Clone
        /// </summary>
        /// <param name="source">GdiBitmap to Clone</param>
        private GdiBitmap(GdiBitmap source)
        {
            this.size = source.size;
            this.hasTransparent = source.hasTransparent;
            this.hasTrueAlpha = source.hasTrueAlpha;
            //
            // clone a copy of the PNG
            //
            if (source.pngBytes != null)
            {
                this.pngBytes = (byte[])source.pngBytes.Clone();
            }
            // The copy gets its own handle, so disposing either bitmap leaves the other usable;
            // the flag value is the one named on this line.
            this.hBitmap = EG.A(source.HBitmap, 0, 0, 0, 0x2000u); // LR_CREATEDIBSECTION
            //
            // get a pointer to the pixels
            //
            EG.WF bitmap = new EG.WF();
            // The pixel pointer must come from the new handle, not the source, so that later
            // writes through it touch only the copy.
            EG.A(this.hBitmap, Marshal.SizeOf(typeof(EG.WF)), ref bitmap);
            this.bits = bitmap.lh;
        }

        /// <summary>
        /// Constructor from a file
        /// </summary>
        /// <param name="fileName">Name of the file</param>
        public GdiBitmap(string fileName)
        {
            using (FileStream stream = File.OpenRead(fileName))
            {
                using (Bitmap bitmap = (Bitmap)Image.FromStream(stream, false, false))
                {
                    this.Create(bitmap, true);
                }
            }
        }

        /// <summary>
        /// Constructor from a bitmap
        /// </summary>
        /// <param name="bitmap">Bitmap</param>
        public GdiBitmap(Bitmap bitmap)
        {
            this.Create(bitmap, true);
        }

        /// <summary>
        /// Constructor from a bitmap of the specified size
        /// </summary>
        /// <param name="width">Width of bitmap</param>
        /// <param name="height">Height of bitmap</param>
        public GdiBitmap(int width, int height)
        {
            this.Create(new Size(width, height));
        }

        /// <summary>
        /// Constructor from Icon
        /// </summary>
        /// <param name="icon">Icon to load from</param>
        public GdiBitmap(Icon icon)
        {
            using (Bitmap bitmap = icon.ToBitmap())
            {
                this.Create(bitmap, false);
            }
        }

        /// <summary>
        /// Constructor from Stream
        /// </summary>
        /// <param name="stream"></param>
        public GdiBitmap(Stream stream)
        {
            using (Bitmap bitmap = (Bitmap)Image.FromStream(stream, false, false))
            {
                this.Create(bitmap, false);
            }
        }

        /// <summary>
        /// The flag is ignored, so this behaves exactly like the single-argument stream
        /// constructor.
        /// </summary>
        public GdiBitmap(Stream stream, bool flag)
        {
            using (Bitmap bitmap = (Bitmap)Image.FromStream(stream, false, false))
            {
                this.Create(bitmap, false);
            }
        }

        /// <summary>
        /// Constructor from byte[]
        /// </summary>
        /// <param name="data">byte[]</param>
        public GdiBitmap(byte[] data)
        {
            using (MemoryStream stream = new MemoryStream(data))
            {
                using (Bitmap bitmap = (Bitmap)Image.FromStream(stream, false, false))
                {
                    this.Create(bitmap, false);
                }
            }
        }

        /// <summary>
        /// Destructor
        /// </summary>
        ~GdiBitmap()
        {
            Dispose(false);
        }

        /// <summary>
        /// IDisposable interface
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        /// <summary>
        /// dispose
        /// </summary>
        /// <param name="disposing">true if Disposing rather then Finalizing</param>
        internal void Dispose(bool disposing)
        {
            // On the finalizer path the handle is released but the disposed flag is not set,
            // because the object is being collected anyway.
            if (disposing == false)
            {
                //
                // we are in the garbage collector, not called from IDisposable
                //
                if (hBitmap != IntPtr.Zero)
                {
                    EG.C(hBitmap);
                }
            }
            else
            {
                // The disposed flag makes repeated Dispose calls release the handle only once.
                if (disposed == false)
                {
                    //
                    // actual dispose, not in the garbage collector
                    //
                    EG.C(hBitmap);
                    // Zeroing the handle keeps the finalizer from releasing it a second time if it
                    // still runs.
                    hBitmap = IntPtr.Zero;
                    pngBytes = null;
                    disposed = true;
                }
            }
        }

        /// <summary>
        /// Clone the bitmap
        /// </summary>
        /// <returns>cloned bitmap</returns>
        public object Clone()
        {
            return new GdiBitmap(this);
        }

        /// <summary>
        /// Private method to create a bitmap handle from the bitmap
        /// </summary>
        /// <param name="bitmap">Bitmap to convert</param>
        /// <param name="keepPng">true to keep the original bytes as .png</param>
        private void Create(Bitmap bitmap, bool keepPng)
        {
            this.size = bitmap.Size;
            //
            // only save the bytes for .png's (icons and such have no bytes)
            //
            if (keepPng == true)
            {
                // Only file and Bitmap constructors keep the encoded PNG, so Save can write the
                // original bytes unchanged instead of re-encoding.
                this.pngBytes = Bitmap2ByteArray(bitmap);
            }
            // Pixels that GDI+ cannot carry into the handle are filled with black.
            this.hBitmap = bitmap.GetHbitmap(Color.Black);
            if (this.hBitmap == IntPtr.Zero)
            {
                throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), "GDIBitmap.Create (Invalid bitmap handle)");
            }
            // Must run after the handle exists, because it reads pixels back from the handle
            // rather than from the GDI+ bitmap.
            IsAlphaBitmap(bitmap);
        }

        /// <summary>
        /// Private method to create a DIB Section with the specified size
        /// </summary>
        /// <param name="size">Size of the bitmap to create</param>
        private void Create(Size size)
        {
            EG.ZF info = new EG.ZF();
            info.A.A = (uint)Marshal.SizeOf(typeof(EG.ZF));
            info.A.lk = size.Width;
            // A negative height makes the DIB top-down, so row 0 is the top row of the image.
            info.A.B = -(size.Height);
            info.A.ll = 1;
            info.A.lm = GdiBitmap.BitsPerPixel;
            info.A.ln = 0;

            // The section's pixel pointer comes back through out into bits, so pixels can be read
            // without another query.
            this.hBitmap = EG.A(IntPtr.Zero, ref info, 0, out this.bits, IntPtr.Zero, 0);

            if (this.hBitmap == IntPtr.Zero)
            {
                throw new System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error(), "Unable to create DIB Bitmap");
            }

            this.size = size;
        }

        /// <summary>
        /// Write a stream containing a .png bitmap
        /// </summary>
        /// <param name="stream"></param>
        public void Save(Stream stream)
        {
            if (pngBytes != null)
            {
                stream.Write(pngBytes, 0, pngBytes.Length);
            }
            else
            {
                //
                // try to save this bitmap to .PNG
                //
                using (Bitmap bitmap = Bitmap.FromHbitmap(hBitmap))
                {
                    bitmap.Save(stream, ImageFormat.Png);
                }
            }
        }

        /// <summary>
        /// Rotate and Flip an image
        /// </summary>
        /// <param name="type">RotateFlip method</param>
        public void RotateFlip(RotateFlipType type)
        {
            // For a 10x4 bitmap count is 40, and the pixel read asks for 160 bytes.
            int count = size.Width * size.Height;
            int[] source = new int[count];
            // The transform runs only when the reported result differs from count; a buffer the
            // read left untouched is written back as all zeros.
            if (EG.A(this.hBitmap, count * 4, source) != count)
            {
                int[] target = new int[count];
                if (type == RotateFlipType.RotateNoneFlipX)
                {
                    int sourceIndex = 0;
                    for (int Y = 0; Y < size.Height; Y++)
                    {
                        // For a horizontal mirror each row fills from its last column backwards;
                        // with width 10, row 2 starts at index 29.
                        int targetIndex = Y * size.Width + (size.Width - 1);
                        for (int X = 0; X < size.Width; X++)
                        {
                            target[targetIndex--] = source[sourceIndex++];
                        }
                    }
                }
                else if (type == RotateFlipType.Rotate180FlipX)
                {
                    int sourceIndex = 0;
                    for (int X = 0; X < size.Height; X++)
                    {
                        // Rows are copied in reverse order with columns kept, a vertical flip;
                        // with height 4 and width 10, source row 0 lands at index 30.
                        int targetIndex = (size.Height - X - 1) * size.Width;
                        for (int Y = 0; Y < size.Width; Y++)
                        {
                            target[targetIndex++] = source[sourceIndex++];
                        }
                    }
                }
                else
                {
                    int sourceIndex = 0;
                    for (int Y = 0; Y < size.Height; Y++)
                    {
                        // Any other type reverses both rows and columns, which is a 180-degree
                        // rotation; source pixel 0 lands at index Width*Height-1.
                        int targetIndex = (size.Height - Y - 1) * size.Width + (size.Width - 1);
                        for (int X = 0; X < size.Width; X++)
                        {
                            target[targetIndex--] = source[sourceIndex++];
                        }
                    }
                }

                EG.zu(this.hBitmap, count * 4, target);
            }
        }

        /// <summary>
        /// Copy the pixels of another bitmap of the same size into this one
        /// </summary>
        /// <param name="other">Ancillary bitmap</param>
        public void CopyBits(GdiBitmap other)
        {
            // Bitmaps of different sizes are ignored silently rather than reporting an error.
            if (this.size == other.Size)
            {
                int count = this.size.Width * this.size.Height;
                int byteCount = count * 4;
                int[] pixels = new int[count];
                // The array is pinned so its address stays valid while native code reads and
                // writes it.
                System.Runtime.InteropServices.GCHandle handle =
                            System.Runtime.InteropServices.GCHandle.Alloc(pixels, System.Runtime.InteropServices.GCHandleType.Pinned);
                IntPtr address = handle.AddrOfPinnedObject();
                if (EG.G(other.HBitmap, byteCount, address) > 0)
                {
                    EG.I(this.hBitmap, byteCount, address);
                }
                // Not in a finally, so the pin leaks if either native call throws.
                handle.Free();
            }
        }

        /// <summary>
        /// Return a new Bitmap from the bitmap handle with correct alpha blends
        /// </summary>
        /// <returns>GDI+ Bitmap</returns>
        public Bitmap GetNewBitmap()
        {
            Bitmap result = null;
            // Bitmaps without real alpha go through FromHbitmap, which yields an opaque bitmap.
            if (this.hasTrueAlpha == false)
            {
                //
                // simple bitmap with no alpha channel
                // create a regular bitmap using Image.FromHbitmap
                //
                result = Bitmap.FromHbitmap(this.hBitmap);
            }
            else
            {
                EG.WF bitmap = new EG.WF();
                EG.A(this.hBitmap, Marshal.SizeOf(typeof(EG.WF)), ref bitmap);
                // The Bitmap wraps the DIB memory directly with a stride of four bytes per pixel,
                // so it is only valid while this object's handle is alive.
                result = new Bitmap(bitmap.B, bitmap.C, bitmap.B * 4, PixelFormat.Format32bppPArgb, bitmap.lh);
                // the DIBSection is created with the origin at the bottom
                // but Bitmap needs the origin at the top and bogs down rendering if we don't swap it
                result.RotateFlip(RotateFlipType.Rotate180FlipX);
            }
            return result;
        }

        /// <summary>
        /// convert a bitmap to a byte array of an in-memory .png
        /// </summary>
        /// <param name="bitmap">Bitmap to convert</param>
        /// <returns>byte[] array of .png file image</returns>
        private byte[] Bitmap2ByteArray(Bitmap bitmap)
        {
            using (MemoryStream stream = new MemoryStream())
            {
                bitmap.Save(stream, ImageFormat.Png);
                return stream.ToArray();
            }
        }

        /// <summary>
        /// Search for a particular transparency color (with high-byte masked)
        /// </summary>
        /// <param name="color">color to search for</param>
        /// <returns>True if the specified color is found</returns>
        public bool HasColor(TI color)
        {
            int value = color.Z;
            int count = (size.Width * size.Height);
            int[] pixels = new int[count];
            // The alpha byte is cleared on both sides, so only RGB decides a match.
            value &= GdiBitmap.TransparentMask;
            bool found = false;
            // A failed pixel read counts as "not found" rather than an error.
            if (EG.A(this.hBitmap, count * 4, pixels) > 0)
            {
                for (int X = 0; X < count; X++)
                {
                    if ((pixels[X] & GdiBitmap.TransparentMask) == value)
                    {
                        found = true;
                        break;
                    }
                }
            }
            return found;
        }

        public bool HasColor(int value)
        {
            int count = (size.Width * size.Height);
            int[] pixels = new int[count];
            value &= GdiBitmap.TransparentMask;
            bool found = false;
            if (EG.A(this.hBitmap, count * 4, pixels) > 0)
            {
                for (int X = 0; X < count; X++)
                {
                    if ((pixels[X] & GdiBitmap.TransparentMask) == value)
                    {
                        found = true;
                        break;
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Determine if any pixel of the bitmap is not fully opaque
        /// </summary>
        /// <returns>True if a pixel has an alpha value below 0xff</returns>
        public bool HasAlpha()
        {
            int count = (size.Width * size.Height);
            int[] pixels = new int[count];
            bool found = false;
            if (EG.A(this.hBitmap, count * 4, pixels) > 0)
            {
                for (int X = 0; X < count; X++)
                {
                    // Stops at the first pixel whose alpha byte is not fully set.
                    if ((pixels[X] & GdiBitmap.OpaqueMask) != GdiBitmap.OpaqueMask)
                    {
                        found = true;
                        break;
                    }
                }
            }
            return found;
        }

        /// <summary>
        /// Determines if any of 5 sample pixels (corners and center) is the specified color.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private bool ColorsAreSpecifiedValue(int value)
        {
            EG.WF bitmap = new EG.WF();
            // A zero result means the handle could not be queried, and then no pixel is tested.
            if (EG.A(this.hBitmap, Marshal.SizeOf(typeof(EG.WF)), ref bitmap) != 0)
            {
                int offset = PixelOffset(0, 0);
                // Offsets count pixels, so they are multiplied by four to get byte offsets; the
                // comparison includes the alpha byte.
                if (Marshal.ReadInt32(bitmap.lh, offset * 4) == value)
                {
                    return true;
                }
                offset = PixelOffset(size.Width - 1, 0);
                if (Marshal.ReadInt32(bitmap.lh, offset * 4) == value)
                {
                    return true;
                }
                offset = PixelOffset(size.Width - 1, size.Height - 1);
                if (Marshal.ReadInt32(bitmap.lh, offset * 4) == value)
                {
                    return true;
                }
                offset = PixelOffset(0, size.Height - 1);
                if (Marshal.ReadInt32(bitmap.lh, offset * 4) == value)
                {
                    return true;
                }
                offset = PixelOffset(size.Width / 2, size.Height / 2);
                if (Marshal.ReadInt32(bitmap.lh, offset * 4) == value)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Get the pixel offset for specified X/Y
        /// </summary>
        /// <param name="X"></param>
        /// <param name="Y"></param>
        /// <returns></returns>
        private int PixelOffset(int X, int Y)
        {
            // Maps a top-based Y onto a bottom-up row order; with height 4 and width 10, point
            // (0,0) maps to offset 30.
            return ((size.Height - Y - 1) * size.Width + X);
        }

        /// <summary>
        /// Determines if a bitmap has an actual alpha channel or color-keyed pixels.
        /// </summary>
        /// <param name="Bmp"></param>
        /// <returns></returns>
        internal bool IsAlphaBitmap(Bitmap Bmp)
        {
            // Partial alpha is only recognised when GDI+ reports an alpha channel, so opaque
            // formats never set hasTrueAlpha.
            bool fHaveAlphaChannel = ((Bmp.Flags & (int)ImageFlags.HasAlpha) != 0);

            int Length = (Bmp.Width * Bmp.Height);
            int[] cArray = new int[Length];

            if (EG.A(this.hBitmap, Length * 4, cArray) > 0)
            {
                // Only the first half of the pixels is scanned, and only every second one of
                // those, so a 10x4 bitmap tests indexes 0,2,...,18.
                Length /= 2;
                for (int cx = 0; cx < Length; cx += 2)
                {
                    // The loop stops at the first hit, so at most one of the two flags is set by a
                    // single scan.
                    if (fHaveAlphaChannel && (cArray[cx] & OpaqueMask) != OpaqueMask)
                    {
                        this.hasTrueAlpha = true;
                        break;
                    }
                    if ((cArray[cx] & GdiBitmap.TransparentMask) == GdiBitmap.ShadowMask)
                    {
                        this.hasTransparent = true;
                        break;
                    }
                }
            }
            return (this.hasTransparent || this.hasTrueAlpha);
        }

        /// <summary>
        /// Get the bitmap pixels
        /// </summary>
        /// <returns></returns>
        public int[] GetBitmapBits()
        {
            int Length = size.Width * size.Height;
            int[] cArray = new int[Length];
            // Unlike the other readers, a failed read here throws instead of returning an empty
            // result.
            if (EG.A(this.hBitmap, Length * 4, cArray) == 0)
            {
                throw new System.ComponentModel.Win32Exception("Unable to read bitmap data (GetBitmapBits)");
            }
            return cArray;
        }

        /// <summary>
        /// Byte[] Contents
        /// </summary>
        public byte[] Bytes
        {
            get { return pngBytes; }
        }

        /// <summary>
        /// Does the image contain color-keyed (transparent) pixels
        /// </summary>
        public bool HasTransparent
        {
            get { return hasTransparent; }
        }

        /// <summary>
        /// Does the image have a real alpha channel
        /// </summary>
        public bool HasTrueAlpha
        {
            get { return hasTrueAlpha; }
        }

        /// <summary>
        /// .Size Property
        /// </summary>
        public Size Size
        {
            get { return size; }
        }

        /// <summary>
        /// .Width Property
        /// </summary>
        public int Width
        {
            get { return size.Width; }
        }

        /// <summary>
        /// .Height Property
        /// </summary>
        public int Height
        {
            get { return size.Height; }
        }

        /// <summary>
        /// Has this image been disposed
        /// </summary>
        public bool IsDisposed
        {
            get { return disposed; }
        }

        /// <summary>
        /// HBitmap Property
        /// </summary>
        public IntPtr HBitmap
        {
            get { return this.hBitmap; }
        }

        // Short names (RJ), as the skin parts and painters call them.
        public bool AB => HasTrueAlpha;
        public Size BB => Size;
        public int CB => Width;
        public int DB => Height;
        public IntPtr FB => HBitmap;
        public bool Z => HasTransparent;
        public void O(RotateFlipType type) => RotateFlip(type);

    }//class GdiBitmap
}//namespace
