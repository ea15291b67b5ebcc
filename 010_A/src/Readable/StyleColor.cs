namespace A
{
    /// <summary>The colours a native skin asks its skin part for, with the values of CH.</summary>
    internal enum StyleColor
    {
        Window = 5,
        WindowText = 8,
        GrayText = 17,
        Control = 15,
    }
}
