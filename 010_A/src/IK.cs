namespace A
{
    /// <summary>
    /// Scroll-bar orientation and parts.
    /// </summary>
    internal enum IK
    {
        A,
        B,
        C,
        D,
        E,
        F,
        G,
        H,
    }
}
