/*
 * Int-returning delegate reading a theme color property into pColor by reference.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate int KI(IntPtr hTheme, int iPartId, int iStateId, int iPropId, ref int pColor);
}
