namespace A
{
    /// <summary>The look of a frame, with the values of SK.</summary>
    internal enum FrameState
    {
        Normal,
    }
}
