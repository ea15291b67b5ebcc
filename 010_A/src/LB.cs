/*
 * Scroll-bar operations on a window handle and bar index: show, enable arrows, set the position,
 * and read or write a JJ info block by reference.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal interface LB
    {
        bool IK(IntPtr hwnd, int bar, bool show);
        bool JK(IntPtr hwnd, int bar, uint arrows);
        int KK(IntPtr hwnd, int bar, int position, bool redraw);
        bool LK(IntPtr hwnd, int bar, ref JJ info);
        int MK(IntPtr hwnd, int bar, ref JJ info, bool redraw);
    }
}
