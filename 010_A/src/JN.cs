/*
 * Interface with two EventHandler events A and B, bool C and IntPtr D.
 */
using System;

namespace A
{
    internal interface JN
    {
        event EventHandler A;
        event EventHandler B;
        bool C { get; }
        IntPtr D { get; }
    }
}
