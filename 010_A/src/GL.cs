namespace A
{
    /// <summary>
    /// Visual state of a button or check glyph: A normal, B hot, C pressed, D disabled; the checked states follow four entries later.
    /// </summary>
    internal enum GL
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
