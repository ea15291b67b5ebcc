using System;
using System.IO;

namespace A
{
    /// <summary>
    /// Window and geometry helpers over user32 (CD): window words, rectangles as DJ, points
    /// packed in message parameters, and window text.
    /// </summary>
    internal static class J
    {
        /// <summary>
        /// Loads a native library from a folder (the folder may be null or empty for the default
        /// search path); a library that cannot be loaded is reported as a Win32Exception.
        /// </summary>
        public static void A(string fileName, string location)
        {
            string path = string.IsNullOrEmpty(location) ? fileName : Path.Combine(location, fileName);
            if (XM.A(path, IntPtr.Zero, 0u) == IntPtr.Zero)
            {
                throw new System.ComponentModel.Win32Exception(System.Runtime.InteropServices.Marshal.GetLastWin32Error(), path);
            }
        }

        /// <summary>GetWindowLongPtr.</summary>
        public static IntPtr C(IntPtr hWnd, int index) => CD.B(hWnd, index);

        /// <summary>GetWindowLong.</summary>
        public static int D(IntPtr hWnd, int index) => (int)CD.A(hWnd, index).ToInt64();

        /// <summary>GetWindowLong, unsigned.</summary>
        public static uint E(IntPtr hWnd, int index) => unchecked((uint)D(hWnd, index));

        /// <summary>GetClassLong.</summary>
        public static int F(IntPtr hWnd, int index) => (int)CD.C(hWnd, index).ToInt64();

        /// <summary>SetWindowLong.</summary>
        public static void G(IntPtr hWnd, int index, int value) => CD.D(hWnd, index, value);

        /// <summary>The point packed in an LPARAM: signed low word x, signed high word y.</summary>
        public static EJ H(IntPtr lParam) => new EJ((short)(p(lParam) & 0xFFFF), (short)((p(lParam) >> 16) & 0xFFFF));

        /// <summary>Packs two words into an LPARAM (MAKELPARAM).</summary>
        public static IntPtr I(int low, int high) => new IntPtr((high << 16) | (low & 0xFFFF));

        /// <summary>Packs a point into an LPARAM.</summary>
        public static IntPtr I(EJ point) => I(point.A, point.B);

        /// <summary>Low word.</summary>
        public static int K(IntPtr value) => p(value) & 0xFFFF;

        /// <summary>High word.</summary>
        public static int L(IntPtr value) => (p(value) >> 16) & 0xFFFF;

        public static DJ M(CD.WB rect) => new DJ(rect.eq, rect.er, rect.es, rect.et);

        public static CD.WB N(DJ rect) => new CD.WB(rect.IB, rect.KB, rect.LB, rect.MB);

        /// <summary>The window's text.</summary>
        public static string Q(IntPtr hWnd)
        {
            int length = CD.yy(hWnd);
            if (length <= 0)
            {
                return string.Empty;
            }
            char[] buffer = new char[length + 1];
            int copied = CD.B(hWnd, buffer, buffer.Length);
            return new string(buffer, 0, copied);
        }

        /// <summary>A screen point relative to the window's top-left corner (the coordinates of the skins' frame layouts).</summary>
        public static EJ R(IntPtr hWnd, EJ point)
        {
            DJ window = V(hWnd);
            return new EJ(point.A - window.IB, point.B - window.KB);
        }

        /// <summary>The screen point packed in an LPARAM, relative to the window's top-left corner.</summary>
        public static EJ R(IntPtr hWnd, IntPtr lParam) => R(hWnd, H(lParam));

        /// <summary>A point relative to the window's top-left corner, in screen coordinates.</summary>
        public static EJ S(IntPtr hWnd, EJ point)
        {
            DJ window = V(hWnd);
            return new EJ(point.A + window.IB, point.B + window.KB);
        }

        /// <summary>The window rectangle in screen coordinates.</summary>
        public static DJ V(IntPtr hWnd)
        {
            CD.WB rect = new CD.WB();
            CD.yr(hWnd, ref rect);
            return M(rect);
        }

        /// <summary>The client rectangle (origin 0, 0).</summary>
        public static DJ W(IntPtr hWnd)
        {
            CD.WB rect = new CD.WB();
            CD.B(hWnd, ref rect);
            return M(rect);
        }

        /// <summary>The client area in the window's own coordinates (relative to its top-left corner).</summary>
        public static DJ X(IntPtr hWnd)
        {
            DJ window = V(hWnd);
            CD.WB client = new CD.WB();
            CD.B(hWnd, ref client);
            CD.A(hWnd, IntPtr.Zero, ref client, 2);
            return new DJ(client.eq - window.IB, client.er - window.KB, client.es - window.IB, client.et - window.KB);
        }

        /// <summary>The window's size at origin 0, 0.</summary>
        public static DJ Y(IntPtr hWnd)
        {
            DJ window = V(hWnd);
            return new DJ(window.TB, window.UB);
        }

        /// <summary>A message parameter as an int.</summary>
        public static int p(IntPtr value) => unchecked((int)value.ToInt64());

        // Readable names of the same helpers (JJCommon).
        public static DJ GetWindowBounds(IntPtr hWnd) => Y(hWnd);
        public static DJ CreateRectangle(CD.WB rect) => M(rect);
        public static EJ BuildPoint(IntPtr lParam) => H(lParam);
        public static int LowWord(IntPtr value) => K(value);
        public static int HighWord(IntPtr value) => L(value);
        public static IntPtr MakeInteger(int low, int high) => I(low, high);
        public static int ToInt32(IntPtr value) => p(value);

        // Readable names of the same helpers (WindowHelper).
        public static DJ ToRect(Native.RECT rect) => new DJ(rect.left, rect.top, rect.right, rect.bottom);
        public static int GetWindowLong(IntPtr hWnd, int index) => D(hWnd, index);
        public static void SetWindowLong(IntPtr hWnd, int index, int value) => G(hWnd, index, value);
        public static DJ GetClientRect(IntPtr hWnd) => W(hWnd);
    }
}
