/*
 * Extends D with edge and frame-control drawing on a device context rectangle.
 */
using System;

namespace A
{
    internal interface DB : D
    {
        bool VC(IntPtr hdc, ref CD.WB rect, int edge, int flags);
        bool WC(IntPtr hdc, ref CD.WB rect, int type, int state);
    }
}
