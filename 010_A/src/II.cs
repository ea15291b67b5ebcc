/*
 * Bool-returning delegate drawing a frame control of a type and state on a context.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate bool II(IntPtr HDC, ref CD.WB lprc, int uType, int uState);
}
