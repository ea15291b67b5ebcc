/*
 * Int-returning delegate taking a window handle, bar index, position and redraw flag.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate int EI(IntPtr hwnd, int nBar, int nPos, bool fRedraw);
}
