using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using System.Security;
using TelsaNex.Drawing;

namespace A
{
    /// <summary>
    /// The drawing canvas of the skins: an off-screen 32-bit top-down DIB section selected into a
    /// memory DC, or, between Y(hdc) and Z(hdc), a device context lent by the caller. All drawing
    /// goes to JC; XB copies the off-screen buffer to a window's DC.
    /// </summary>
    internal sealed class QJ : IDisposable
    {
        private const int SRCCOPY = 0x00CC0020;
        private const uint DT_CALCRECT = 0x400;

        private IntPtr memoryDc;
        private IntPtr bitmap;
        private IntPtr oldBitmap;
        private IntPtr bits;
        private Size bufferSize;
        private Size size;
        private IntPtr lentDc;
        private int savedState;

        /// <summary>The size wanted by the next AB; the buffer grows to hold it.</summary>
        public Size CC
        {
            set { this.size = value; }
        }

        /// <summary>The size of the off-screen buffer; its width is the row length in pixels.</summary>
        public Size DC => this.bufferSize;

        /// <summary>The device context drawn into.</summary>
        public IntPtr JC => this.lentDc != IntPtr.Zero ? this.lentDc : this.memoryDc;

        /// <summary>The pixels of the off-screen buffer (top-down rows of 32-bit values).</summary>
        public IntPtr KC => this.bits;

        /// <summary>
        /// Makes the canvas ready for drawing: the buffer is (re)created when it is smaller than
        /// the size asked for, and the clip and origin are reset.
        /// </summary>
        public void AB()
        {
            if (this.memoryDc == IntPtr.Zero || this.size.Width > this.bufferSize.Width || this.size.Height > this.bufferSize.Height)
            {
                this.CreateBuffer(new Size(Math.Max(this.size.Width, this.bufferSize.Width), Math.Max(this.size.Height, this.bufferSize.Height)));
            }
            CD.zi(this.memoryDc, IntPtr.Zero);
            CD.M(this.memoryDc, 0, 0, IntPtr.Zero);
        }

        /// <summary>Draws into a device context of the caller's until Z is called.</summary>
        public void Y(IntPtr hdc)
        {
            this.lentDc = hdc;
            this.savedState = SaveDC(hdc);
        }

        /// <summary>Gives the lent device context back, with its state as it was lent.</summary>
        public void Z(IntPtr hdc)
        {
            RestoreDC(hdc, this.savedState);
            this.lentDc = IntPtr.Zero;
        }

        /// <summary>Limits drawing to a rectangle, replacing the clip.</summary>
        public void BB(DJ clip)
        {
            CD.zi(this.JC, IntPtr.Zero);
            CD.I(this.JC, clip.IB, clip.KB, clip.LB, clip.MB);
        }

        /// <summary>Limits drawing to a region, within the clip.</summary>
        public void BB(IntPtr region)
        {
            CD.N(this.JC, region, 1);
        }

        /// <summary>Leaves a rectangle out of the clip.</summary>
        public void CB(DJ bounds)
        {
            CD.J(this.JC, bounds.IB, bounds.KB, bounds.LB, bounds.MB);
        }

        /// <summary>Limits drawing to a rectangle, within the clip.</summary>
        public void EB(DJ bounds)
        {
            CD.I(this.JC, bounds.IB, bounds.KB, bounds.LB, bounds.MB);
        }

        /// <summary>Moves the drawing origin.</summary>
        public void FB(int x, int y)
        {
            CD.L(this.JC, x, y, IntPtr.Zero);
        }

        public void NB(DJ bounds, GJ brush)
        {
            CD.WB rect = global::A.J.N(bounds);
            CD.A(this.JC, ref rect, brush.H);
        }

        public void NB(DJ bounds, TI color)
        {
            IntPtr brush = CD.L(color.Z);
            CD.WB rect = global::A.J.N(bounds);
            CD.A(this.JC, ref rect, brush);
            CD.V(brush);
        }

        public void NB(DJ bounds, Color color)
        {
            this.NB(bounds, new TI(color));
        }

        /// <summary>Fills the ring inside bounds whose widths are the margins.</summary>
        public void NB(DJ bounds, Margins margins, TI color)
        {
            this.NB(new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB + margins.Top), color);
            this.NB(new DJ(bounds.IB, bounds.MB - margins.Bottom, bounds.LB, bounds.MB), color);
            this.NB(new DJ(bounds.IB, bounds.KB + margins.Top, bounds.IB + margins.Left, bounds.MB - margins.Bottom), color);
            this.NB(new DJ(bounds.LB - margins.Right, bounds.KB + margins.Top, bounds.LB, bounds.MB - margins.Bottom), color);
        }

        /// <summary>A one-pixel frame.</summary>
        public void JB(DJ bounds, TI color)
        {
            this.NB(bounds, new Margins(1), color);
        }

        public void JB(DJ bounds, int width, TI color)
        {
            this.NB(bounds, new Margins(width), color);
        }

        /// <summary>
        /// Draws edges ring by ring from the outside in: each row names, by index into colors,
        /// the colour of its left, top, right and bottom side.
        /// </summary>
        public void LB(DJ bounds, HH[] rows, TI[] colors)
        {
            foreach (HH row in rows)
            {
                this.NB(new DJ(bounds.IB, bounds.KB, bounds.IB + 1, bounds.MB), colors[(int)row.A]);
                this.NB(new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB + 1), colors[(int)row.B]);
                this.NB(new DJ(bounds.LB - 1, bounds.KB, bounds.LB, bounds.MB), colors[(int)row.C]);
                this.NB(new DJ(bounds.IB, bounds.MB - 1, bounds.LB, bounds.MB), colors[(int)row.D]);
                bounds.Q(1);
            }
        }

        /// <summary>Draws text in a colour, with a transparent background.</summary>
        public void SB(string text, DJ bounds, FJ font, TI color, uint format)
        {
            IntPtr hdc = this.JC;
            int oldColor = CD.Q(hdc, color.Z);
            this.DrawText(text, bounds, font, format);
            CD.Q(hdc, oldColor);
        }

        /// <summary>Draws text in the current text colour: in the content area, or in bounds when they are the same.</summary>
        public void MB(string text, DJ bounds, DJ content, FJ font, uint format, int glowSize)
        {
            this.DrawText(text, content, font, format);
        }

        /// <summary>Draws a focus rectangle.</summary>
        public void MB(DJ bounds)
        {
            CD.WB rect = global::A.J.N(bounds);
            DrawFocusRect(this.JC, ref rect);
        }

        /// <summary>The rectangle text takes when drawn in bounds.</summary>
        public DJ TB(string text, DJ bounds, FJ font, uint format)
        {
            CD.WB rect = global::A.J.N(bounds);
            IntPtr old = CD.M(this.JC, font.I);
            CD.A(this.JC, text, text.Length, ref rect, format | DT_CALCRECT);
            CD.M(this.JC, old);
            return global::A.J.M(rect);
        }

        /// <summary>The size text takes.</summary>
        public Size TB(string text, FJ font, uint format)
        {
            return this.TB(text, new DJ(0, 0, short.MaxValue, 0), font, format).SB;
        }

        /// <summary>A GDI+ surface over the canvas; smooth drawing when asked.</summary>
        public Graphics T(bool smooth)
        {
            Graphics graphics = Graphics.FromHdc(this.JC);
            if (smooth)
            {
                graphics.SmoothingMode = SmoothingMode.AntiAlias;
            }
            return graphics;
        }

        /// <summary>Copies a rectangle of the buffer to the same place in a device context.</summary>
        public void XB(IntPtr hdc, DJ bounds)
        {
            BitBlt(hdc, bounds.IB, bounds.KB, bounds.TB, bounds.UB, this.memoryDc, bounds.IB, bounds.KB, SRCCOPY);
        }

        /// <summary>Copies only the ring of the buffer whose widths are the margins.</summary>
        public void XB(IntPtr hdc, Margins margins)
        {
            DJ all = new DJ(this.size);
            this.XB(hdc, new DJ(all.IB, all.KB, all.LB, all.KB + margins.Top));
            this.XB(hdc, new DJ(all.IB, all.MB - margins.Bottom, all.LB, all.MB));
            this.XB(hdc, new DJ(all.IB, all.KB + margins.Top, all.IB + margins.Left, all.MB - margins.Bottom));
            this.XB(hdc, new DJ(all.LB - margins.Right, all.KB + margins.Top, all.LB, all.MB - margins.Bottom));
        }

        /// <summary>Copies the whole canvas size.</summary>
        public void XB(IntPtr hdc)
        {
            this.XB(hdc, new DJ(this.size));
        }

        /// <summary>Draws part of an image at its own size, aligned in bounds.</summary>
        public void YB(RJ image, DJ bounds, DJ source, ContentAlignment alignment)
        {
            this.DrawImage(image, Align(bounds, source, alignment), source, -1, TI.O, false);
        }

        public void YB(RJ image, DJ bounds, DJ source, ContentAlignment alignment, int alpha)
        {
            this.DrawImage(image, Align(bounds, source, alignment), source, alpha, TI.O, false);
        }

        public void YB(RJ image, DJ bounds, DJ source, ContentAlignment alignment, TI transparent)
        {
            this.DrawImage(image, Align(bounds, source, alignment), source, -1, transparent, true);
        }

        /// <summary>Stretches part of an image over bounds.</summary>
        public void ZB(RJ image, DJ bounds, DJ source)
        {
            this.DrawImage(image, bounds, source, -1, TI.O, false);
        }

        public void ZB(RJ image, DJ bounds, DJ source, int alpha)
        {
            this.DrawImage(image, bounds, source, alpha, TI.O, false);
        }

        public void ZB(RJ image, DJ bounds, DJ source, TI transparent)
        {
            this.DrawImage(image, bounds, source, -1, transparent, true);
        }

        /// <summary>
        /// Nine-cell stretch: the margins of the source keep their size at the corners, the
        /// edges stretch along one side and the centre both ways; borderOnly leaves the centre out.
        /// </summary>
        public void ZB(RJ image, DJ bounds, DJ source, Margins margins, bool borderOnly)
        {
            this.NineCells(image, bounds, source, margins, borderOnly, false, -1, TI.O, false);
        }

        public void ZB(RJ image, DJ bounds, DJ source, Margins margins, int alpha, bool borderOnly)
        {
            this.NineCells(image, bounds, source, margins, borderOnly, false, alpha, TI.O, false);
        }

        public void ZB(RJ image, DJ bounds, DJ source, Margins margins, TI transparent, bool borderOnly)
        {
            this.NineCells(image, bounds, source, margins, borderOnly, false, -1, transparent, true);
        }

        /// <summary>As ZB, but the edges and the centre are tiled instead of stretched.</summary>
        public void AC(RJ image, DJ bounds, DJ source, Margins margins, bool borderOnly)
        {
            this.NineCells(image, bounds, source, margins, borderOnly, true, -1, TI.O, false);
        }

        public void AC(RJ image, DJ bounds, DJ source, Margins margins, int alpha, bool borderOnly)
        {
            this.NineCells(image, bounds, source, margins, borderOnly, true, alpha, TI.O, false);
        }

        public void AC(RJ image, DJ bounds, DJ source, Margins margins, TI transparent, bool borderOnly)
        {
            this.NineCells(image, bounds, source, margins, borderOnly, true, -1, transparent, true);
        }

        // Readable names of the same canvas (MemoryDisplayObject).
        public IntPtr Hdc => this.JC;
        public void AttachClippingArea(DJ clip) => this.BB(clip);
        public void CopyTo(IntPtr hdc, DJ bounds) => this.XB(hdc, bounds);
        public void FillRectangle(DJ bounds, TI color) => this.NB(bounds, color);
        public void FillRectangle(DJ bounds, GJ brush) => this.NB(bounds, brush);

        // Readable names of the same canvas (DeviceContext).
        public IntPtr Handle => this.JC;
        public void Begin(IntPtr hdc) => this.Y(hdc);
        public void End(IntPtr hdc) => this.Z(hdc);
        public void FillRect(DJ bounds, GJ brush) => this.NB(bounds, brush);
        public void DrawBorder(DJ bounds, ColorIndex color) => this.JB(bounds, TI.W((CH)color));

        public void Dispose()
        {
            if (this.memoryDc != IntPtr.Zero)
            {
                CD.M(this.memoryDc, this.oldBitmap);
                CD.V(this.bitmap);
                CD.W(this.memoryDc);
                this.memoryDc = IntPtr.Zero;
                this.bitmap = IntPtr.Zero;
                this.bits = IntPtr.Zero;
                this.bufferSize = Size.Empty;
            }
        }

        private void CreateBuffer(Size newSize)
        {
            this.Dispose();
            newSize = new Size(Math.Max(1, newSize.Width), Math.Max(1, newSize.Height));
            EG.ZF info = new EG.ZF();
            info.A.A = (uint)Marshal.SizeOf(typeof(EG.YF));
            info.A.lk = newSize.Width;
            info.A.B = -newSize.Height;
            info.A.ll = 1;
            info.A.lm = 32;
            this.memoryDc = CreateCompatibleDC(IntPtr.Zero);
            this.bitmap = EG.A(this.memoryDc, ref info, 0, out this.bits, IntPtr.Zero, 0);
            this.oldBitmap = CD.M(this.memoryDc, this.bitmap);
            this.bufferSize = newSize;
        }

        private void DrawText(string text, DJ bounds, FJ font, uint format)
        {
            IntPtr hdc = this.JC;
            CD.WB rect = global::A.J.N(bounds);
            IntPtr old = CD.M(hdc, font.I);
            int oldMode = CD.R(hdc, 1);
            CD.A(hdc, text, text.Length, ref rect, format);
            CD.R(hdc, oldMode);
            CD.M(hdc, old);
        }

        private static DJ Align(DJ bounds, DJ source, ContentAlignment alignment)
        {
            DJ target = new DJ(source.TB, source.UB);
            target.GB(bounds, alignment);
            return target;
        }

        /// <summary>
        /// Copies a source rectangle of an image to a target rectangle: blended with its alpha
        /// (alpha 0..255), with one colour left out (transparent), or plainly.
        /// </summary>
        private void DrawImage(RJ image, DJ target, DJ source, int alpha, TI transparent, bool keyed)
        {
            if (target.TB <= 0 || target.UB <= 0 || source.TB <= 0 || source.UB <= 0)
            {
                return;
            }
            IntPtr imageDc = CreateCompatibleDC(this.JC);
            IntPtr old = CD.M(imageDc, image.FB);
            if (alpha >= 0 || image.AB)
            {
                CD.WC blend = new CD.WC();
                blend.C = (byte)(alpha >= 0 ? alpha : 255);
                blend.D = (byte)(image.AB ? 1 : 0);
                CD.A(this.JC, target.IB, target.KB, target.TB, target.UB, imageDc, source.IB, source.KB, source.TB, source.UB, blend);
            }
            else if (keyed)
            {
                CD.E(this.JC, target.IB, target.KB, target.TB, target.UB, imageDc, source.IB, source.KB, source.TB, source.UB, transparent.Z);
            }
            else
            {
                SetStretchBltMode(this.JC, 4);
                StretchBlt(this.JC, target.IB, target.KB, target.TB, target.UB, imageDc, source.IB, source.KB, source.TB, source.UB, SRCCOPY);
            }
            CD.M(imageDc, old);
            CD.W(imageDc);
        }

        private void NineCells(RJ image, DJ bounds, DJ source, Margins margins, bool borderOnly, bool tile, int alpha, TI transparent, bool keyed)
        {
            int[] tx = { bounds.IB, bounds.IB + margins.Left, bounds.LB - margins.Right, bounds.LB };
            int[] ty = { bounds.KB, bounds.KB + margins.Top, bounds.MB - margins.Bottom, bounds.MB };
            int[] sx = { source.IB, source.IB + margins.Left, source.LB - margins.Right, source.LB };
            int[] sy = { source.KB, source.KB + margins.Top, source.MB - margins.Bottom, source.MB };
            for (int row = 0; row < 3; row++)
            {
                for (int column = 0; column < 3; column++)
                {
                    if (borderOnly && row == 1 && column == 1)
                    {
                        continue;
                    }
                    DJ target = new DJ(tx[column], ty[row], tx[column + 1], ty[row + 1]);
                    DJ cell = new DJ(sx[column], sy[row], sx[column + 1], sy[row + 1]);
                    if (tile && (row == 1 || column == 1))
                    {
                        this.TileCell(image, target, cell, alpha, transparent, keyed);
                    }
                    else
                    {
                        this.DrawImage(image, target, cell, alpha, transparent, keyed);
                    }
                }
            }
        }

        private void TileCell(RJ image, DJ target, DJ cell, int alpha, TI transparent, bool keyed)
        {
            if (cell.TB <= 0 || cell.UB <= 0)
            {
                return;
            }
            for (int y = target.KB; y < target.MB; y += cell.UB)
            {
                int height = Math.Min(cell.UB, target.MB - y);
                for (int x = target.IB; x < target.LB; x += cell.TB)
                {
                    int width = Math.Min(cell.TB, target.LB - x);
                    this.DrawImage(image, new DJ(x, y, x + width, y + height), new DJ(cell.IB, cell.KB, cell.IB + width, cell.KB + height), alpha, transparent, keyed);
                }
            }
        }

        [DllImport("gdi32.dll", EntryPoint = "CreateCompatibleDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        private static extern IntPtr CreateCompatibleDC(IntPtr hdc);

        [DllImport("gdi32.dll", EntryPoint = "BitBlt", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        private static extern bool BitBlt(IntPtr hdc, int x, int y, int width, int height, IntPtr source, int sourceX, int sourceY, int rop);

        [DllImport("gdi32.dll", EntryPoint = "StretchBlt", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        private static extern bool StretchBlt(IntPtr hdc, int x, int y, int width, int height, IntPtr source, int sourceX, int sourceY, int sourceWidth, int sourceHeight, int rop);

        [DllImport("gdi32.dll", EntryPoint = "SetStretchBltMode", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        private static extern int SetStretchBltMode(IntPtr hdc, int mode);

        [DllImport("gdi32.dll", EntryPoint = "SaveDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        private static extern int SaveDC(IntPtr hdc);

        [DllImport("gdi32.dll", EntryPoint = "RestoreDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        private static extern bool RestoreDC(IntPtr hdc, int savedDc);

        [DllImport("user32.dll", EntryPoint = "DrawFocusRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        private static extern bool DrawFocusRect(IntPtr hdc, ref CD.WB rect);
    }
}
