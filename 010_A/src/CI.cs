/*
 * Bool-returning delegate taking a window handle, bar index and show flag.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate bool CI(IntPtr hwnd, int wBar, bool fShow);
}
