namespace A
{
    /// <summary>
    /// The look of one part of a scroll bar, with the values of DL.
    /// </summary>
    internal enum ElementState
    {
        Normal,
        Hot,
        Pressed,
        Disabled,
    }
}
