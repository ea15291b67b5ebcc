namespace A
{
    /// <summary>
    /// Parts and hit regions of a skinned form frame, as TH and HF use them.
    /// </summary>
    internal enum FK
    {
        A,
        B,
        E,
        G,
        H,
        I,
        J,
        K,
        L,
        O,
        P,
        Q,
        R,
        S,
        T,
        U,
        V,
        W,
        X,
    }
}
