/*
 * Int-returning delegate drawing a themed part and state into a rectangle, with clip pointer.
 */
using System;
using System.Security;

namespace A
{
    [SuppressUnmanagedCodeSecurity]
    internal delegate int JI(IntPtr hTheme, IntPtr hDC, int iPartID, int iStateID, ref CD.WB pRect, IntPtr pClipRect);
}
