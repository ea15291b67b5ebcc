/*
 * Interface with a JM event FC and a read-only IntPtr HK.
 */
using System;

namespace A
{
    internal interface JB
    {
        event JM FC;
        IntPtr HK { get; }
    }
}
