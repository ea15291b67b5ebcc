/*
 * Scroll-bar calls on a window handle and bar index, with info passed as a JJ by reference, plus
 * edge, frame-control and themed-background drawing on a device context.
 */
using System;

namespace A
{
    internal interface BE
    {
        bool TB(IntPtr hwnd, int bar, bool show);
        bool UB(IntPtr hwnd, int bar, uint arrows);
        int VB(IntPtr hwnd, int bar, int position, bool redraw);
        bool WB(IntPtr hwnd, int bar, ref JJ info);
        int XB(IntPtr hwnd, int bar, ref JJ info, bool redraw);
        bool YB(IntPtr hdc, ref CD.WB rect, int edge, int flags);
        bool ZB(IntPtr hdc, ref CD.WB rect, int type, int state);
        int AC(IntPtr theme, IntPtr hdc, int partId, int stateId, ref CD.WB rect, IntPtr clipRect);
    }
}
