namespace A
{
    /// <summary>
    /// Edge and border styles.
    /// </summary>
    internal enum GH
    {
        A,
        B,
        C,
        D,
        E,
        F,
        G,
    }
}
