/*
 * Bool-returning delegate filling a JJ by reference for a window and bar.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate bool FI(IntPtr hwnd, int fnBar, ref JJ lpsi);
}
