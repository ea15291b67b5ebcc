/*
 * Declares the GDI and user32 imports that read, create and copy bitmaps and make pens, pattern
 * brushes and system colours, while several members only forward to CD. Overloads share a name and
 * are told apart by parameter types, so the argument types at a call choose the native function.
 * The structs are sequential so their fields match the native layouts.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace A
{
    /// <summary>
    /// GDI and user32 calls for bitmaps (those declared in CD are forwarded there), brushes, pens, stock objects and resources, as the
    /// bitmap, brush and font wrappers use them.
    /// </summary>
    internal static class EG
    {
        /// <summary>BITMAP: lh is the pixel pointer, B the width and C the height.</summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct WF
        {
            /// <summary>
            /// BITMAP order: type, then width and height; D is the bytes per scan line and F the
            /// bits per pixel.
            /// </summary>
            public int A;
            public int B;
            public int C;
            public int D;
            public short E;
            public short F;
            public IntPtr lh;
        }

        /// <summary>BITMAPINFOHEADER: A size, lk width, B height, ll planes, lm bit count, ln compression.</summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct YF
        {
            /// <summary>
            /// Callers set A to the struct's size before passing it; a negative B means the rows
            /// run top-down.
            /// </summary>
            public uint A;
            public int lk;
            public int B;
            public short ll;
            public short lm;
            public int ln;
            public int C;
            public int D;
            public int E;
            public int F;
            public int G;
        }

        /// <summary>BITMAPINFO with its header in A.</summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct ZF
        {
            public YF A;
            /// <summary>
            /// B fills the four bytes of the first colour-table entry that BITMAPINFO ends with.
            /// </summary>
            public int B;
        }

        [DllImport("user32.dll", EntryPoint = "CopyImage", ExactSpelling = true, SetLastError = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, int B, int C, int D, uint E);

        /// <summary>
        /// B is the buffer size, the size of WF, and the result is the bytes written, zero on
        /// failure.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GetObjectW", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, int B, ref WF C);

        /// <summary>
        /// B counts bytes, not ints: a 10 by 5 bitmap at 32 bits needs 200 bytes and fills 50 ints.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GetBitmapBits", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, int B, [Out] int[] C);

        /// <summary>
        /// D receives the section's pixel pointer, which stays valid until the bitmap is deleted.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "CreateDIBSection", ExactSpelling = true, SetLastError = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, ref ZF B, int C, out IntPtr D, IntPtr E, int F);

        public static bool C(IntPtr A) => CD.V(A);

        [DllImport("gdi32.dll", EntryPoint = "CreatePen", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr F(int A, int B, int C);

        [DllImport("gdi32.dll", EntryPoint = "CreatePatternBrush", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr F(IntPtr A);

        public static IntPtr G(int A) => CD.L(A);

        /// <summary>
        /// Same call writing into unmanaged or pinned memory, such as a pinned AE array.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GetBitmapBits", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int G(IntPtr A, int B, IntPtr C);

        public static IntPtr H(int A) => CD.M(A);

        [DllImport("gdi32.dll", EntryPoint = "SetBitmapBits", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr I(IntPtr A, int B, IntPtr C);

        /// <summary>
        /// The result is laid out as 0x00BBGGRR, with red in the low byte.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetSysColor", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int J(int A);

        public static IntPtr M(IntPtr A, IntPtr B) => CD.H(A, B);

        public static IntPtr N(IntPtr A, IntPtr B) => CD.I(A, B);

        [DllImport("gdi32.dll", EntryPoint = "SetBitmapBits", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int zu(IntPtr A, int B, int[] C);
    }
}
