namespace A
{
    /// <summary>
    /// Window message numbers, by their Windows names, as the readable skins switch on them.
    /// </summary>
    internal enum WindowsMessage
    {
        MOVE = 0x0003,
        SIZE = 0x0005,
        SETFOCUS = 0x0007,
        KILLFOCUS = 0x0008,
        ENABLE = 0x000A,
        PAINT = 0x000F,
        ERASEBKGND = 0x0014,
        SBM_SETSCROLLINFO = 0x00E9,
        SBM_GETSCROLLINFO = 0x00EA,
        BM_SETSTATE = 0x00F3,
        TIMER = 0x0113,
        CHANGEUISTATE = 0x0127,
        UPDATEUISTATE = 0x0128,
        MOUSEMOVE = 0x0200,
        LBUTTONDOWN = 0x0201,
        LBUTTONUP = 0x0202,
        LBUTTONDBLCLK = 0x0203,
        MOUSELEAVE = 0x02A3,
        PRINTCLIENT = 0x0318,
    }
}
