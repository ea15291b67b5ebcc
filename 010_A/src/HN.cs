namespace A
{
    /// <summary>
    /// Window classes of native windows that NativeControlFactory skins.
    /// </summary>
    internal enum HN
    {
        A,
        B,
        C,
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
        P,
        Q,
        R,
        S,
        T,
        U,
        V,
        W,
        X,
        Y,
        Z,
        AB,
        BB,
        CB,
    }
}
