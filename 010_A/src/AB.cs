/*
 * Interface with one int-returning call taking a theme handle, device context, part, state and
 * rectangle.
 */
using System;

namespace A
{
    internal interface AB
    {
        int RC(IntPtr theme, IntPtr hdc, int partId, int stateId, ref CD.WB rect, IntPtr clipRect);
    }
}
