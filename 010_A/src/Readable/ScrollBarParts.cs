namespace A
{
    /// <summary>
    /// The parts of a scroll bar the skin draws, with the values of ZJ.
    /// </summary>
    internal enum ScrollBarParts
    {
        UpArrow = 0,
        DownArrow = 1,
        Thumb = 2,
        UpperShaft = 4,
        LowerShaft = 5,
    }
}
