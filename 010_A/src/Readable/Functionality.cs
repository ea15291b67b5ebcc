namespace A
{
    /// <summary>
    /// The library's own messages to the readable skins. They follow the numbering of the
    /// messages the library reflects back to a control (0x9000 plus the Windows message, as the
    /// edit and static skins use for WM_CTLCOLOREDIT and WM_CTLCOLORSTATIC): the dialog's colour
    /// request (WM_CTLCOLORDLG) and a button's default-style request (BM_SETSTYLE).
    /// </summary>
    internal enum Functionality
    {
        MT_WM_SETDEFAULT = 0x90F4,
        MT_WM_CTLCOLOR = 0x9136,
    }
}
