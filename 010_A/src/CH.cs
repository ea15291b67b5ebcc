namespace A
{
    /// <summary>
    /// System colour indices, in the order of the Windows COLOR_ constants (31 of them; DH maps KnownColor to and from them).
    /// </summary>
    internal enum CH
    {
        A,
        B,
        C,
        D,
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
        DB,
        EB,
    }
}
