namespace A
{
    /// <summary>
    /// Skin parts of tabs and edges that HF draws.
    /// </summary>
    internal enum HK
    {
        E,
        F,
        G,
        H,
        I,
        J,
        K,
        L,
        M,
        N,
        O,
    }
}
