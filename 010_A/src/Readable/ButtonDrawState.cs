namespace A
{
    /// <summary>
    /// A push button's look, in the order of the skin's button images (the button part's OK
    /// states: normal, hot, pressed, disabled, default); the checked looks of a toggle button
    /// follow.
    /// </summary>
    internal enum ButtonDrawState
    {
        Normal,
        Hot,
        Pressed,
        Disabled,
        Default,
        Checked,
        CheckedHot,
    }
}
