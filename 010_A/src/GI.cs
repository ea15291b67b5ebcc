/*
 * Int-returning delegate writing a JJ by reference for a window and bar, with redraw.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate int GI(IntPtr hwnd, int fnBar, ref JJ lpsi, bool fRedraw);
}
