namespace A
{
    /// <summary>The direction of a scroll bar, with the values of SG.</summary>
    internal enum ScrollBarKind
    {
        Vertical = 1,
    }
}
