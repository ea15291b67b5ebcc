using System;

namespace A
{
    /// <summary>
    /// Event data naming a window handle (JM handlers).
    /// </summary>
    internal sealed class KM : EventArgs
    {
        public readonly IntPtr A;

        public KM(IntPtr handle)
        {
            this.A = handle;
        }
    }
}
