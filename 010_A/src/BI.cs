/*
 * Bool-returning delegate over a window handle, message number and two pointer-sized arguments.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate bool BI(IntPtr hWnd, int nMsg, IntPtr wParam, IntPtr lParam);
}
