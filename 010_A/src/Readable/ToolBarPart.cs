namespace A
{
    /// <summary>The parts of a tool bar, with the values of CK (the skin's TOOLBAR parts).</summary>
    internal enum ToolBarPart
    {
        Button = 0,
        DropDown = 1,
        DropDownMain = 2,
        DropDownArrow = 3,
        Separator = 4,
    }
}
