using System;

namespace A
{
    /// <summary>
    /// What the mouse does to a control: over it (Hot) and pressing it (Pressed), as flags, with
    /// the values of LG.
    /// </summary>
    [Flags]
    internal enum EntityState
    {
        Normal = 0,
        Hot = 1,
        Pressed = 2,
    }
}
