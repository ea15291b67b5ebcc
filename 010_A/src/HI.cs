/*
 * Bool-returning delegate drawing an edge on a context rectangle with flags.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate bool HI(IntPtr HDC, ref CD.WB lprc, int edge, int grfFlags);
}
