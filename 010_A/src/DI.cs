/*
 * Bool-returning delegate taking a window handle, bar flags and an arrows mask.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate bool DI(IntPtr hwnd, int wSBflags, uint wArrows);
}
