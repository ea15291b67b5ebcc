namespace A
{
    /// <summary>The border a native skin gives its window.</summary>
    internal enum NcStateStyle
    {
        Background,
        Flat,
        Sunken,
    }
}
