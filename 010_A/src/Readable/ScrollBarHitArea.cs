namespace A
{
    /// <summary>
    /// The part of a scroll bar under a point, with the values of TG that the layout (MN)
    /// reports.
    /// </summary>
    internal enum ScrollBarHitArea
    {
        None,
        UpArrow,
        DownArrow,
        Thumb,
        ShaftUp,
        ShaftDown,
    }
}
