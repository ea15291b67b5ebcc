namespace A
{
    /// <summary>The look of a tool bar's background, with the values of ML.</summary>
    internal enum BackgroundState
    {
        Normal,
    }
}
