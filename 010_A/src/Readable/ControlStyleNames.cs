namespace A
{
    /// <summary>
    /// Readable names of the colours every part of a skin has (ControlStyle, that is D).
    /// </summary>
    internal static class ControlStyleNames
    {
        extension(D style)
        {
            public TI GetColor(StyleColor color) => style.JB((CH)color);

            public GJ GetBrush(StyleColor color) => style.KB((CH)color);
        }
    }
}
