/*
 * Skins a native toolbar window by taking over its background erase and its custom-draw
 * notifications, and paints everything through the ToolBarStyle object. OnAttachedToNC captures
 * the window style flags and asks the parent whether it is a bar, and those values then decide how
 * the background, separators, images and text are laid out. The skin notify message drives the
 * custom-draw stages when it carries NM_CUSTOMDRAW. Prepaint asks for per-item and postpaint
 * notifications, item prepaint draws each button in full and suppresses native drawing, and
 * postpaint redraws separators on flat toolbars. Button data comes from toolbar messages into a
 * growable array. The image list and real icon size are fetched the first time an image is drawn.
 * NcStyle must be set before any painting, since every drawing path uses m_style.
 */
using System;
using System.Text;
using System.Drawing;
using System.Runtime.InteropServices;

namespace TelsaNex.Win
{
    internal sealed class ToolBarControlEx : NativeControl
    {
        private const int WM_ERASEBKGND = 0x0014;
        private const int WM_SKIN_NOTIFY = 0x9400;
        private const uint WM_SKIN_PARENTQUERY = 0x3905;

        private const uint TB_BUTTONCOUNT = 0x0418;
        private const uint TB_COMMANDTOINDEX = 0x0419;
        private const uint TB_GETITEMRECT = 0x041D;
        private const uint TB_GETIMAGELIST = 0x0431;
        private const uint TB_GETBUTTONINFOW = 0x043F;

        private const uint TBIF_IMAGE = 0x00000001;
        private const uint TBIF_TEXT = 0x00000002;
        private const uint TBIF_STATE = 0x00000004;
        private const uint TBIF_STYLE = 0x00000008;
        private const uint TBIF_SIZE = 0x00000040;
        private const uint TBIF_BYINDEX = 0x80000000;

        private const int NM_CUSTOMDRAW = -12;
        private const int CDDS_PREPAINT = 0x00000001;
        private const int CDDS_POSTPAINT = 0x00000002;
        private const int CDDS_PREERASE = 0x00000003;
        private const int CDDS_ITEMPREPAINT = 0x00010001;
        private const int CDRF_DODEFAULT = 0x00000000;
        private const int CDRF_SKIPDEFAULT = 0x00000004;
        private const int CDRF_NOTIFYPOSTPAINT = 0x00000010;
        private const int CDRF_NOTIFYITEMDRAW = 0x00000020;

        private const int CDIS_SELECTED = 0x0001;
        private const int CDIS_DISABLED = 0x0004;
        private const int CDIS_CHECKED = 0x0008;
        private const int CDIS_HOT = 0x0040;

        private const int TBSTYLE_SEP = 0x0001;
        private const int TBSTYLE_DROPDOWN = 0x0008;
        private const int BTNS_WHOLEDROPDOWN = 0x0080;
        private const int TBSTYLE_WRAPABLE = 0x0200;
        private const int TBSTYLE_FLAT = 0x0800;
        private const int TBSTYLE_LIST = 0x1000;
        private const int TBSTYLE_TRANSPARENT = 0x8000;

        private const uint DT_CENTER = 0x00000001;
        private const uint DT_VCENTER = 0x00000004;
        private const uint DT_WORDBREAK = 0x00000010;
        private const uint DT_NOCLIP = 0x00000100;
        private const uint DT_END_ELLIPSIS = 0x00008000;

        private const int ILD_TRANSPARENT = 0x0001;

        private const int GWL_STYLE = -16;
        private const int GWL_EXSTYLE = -20;

        /// <summary>
        /// Starting length of m_buttons; GetButtonInfo grows the array to index + 1 when a higher
        /// index is asked for.
        /// </summary>
        private const int BUTTON_CACHE_SIZE = 32;
        /// <summary>
        /// Starting length of the separator array in GetSeparatorRects, which doubles it each time
        /// it fills up.
        /// </summary>
        private const int SEPARATOR_CAPACITY = 32;
        /// <summary>
        /// Length of the text buffer handed to TB_GETBUTTONINFOW; cchText is one less so a
        /// terminator still fits.
        /// </summary>
        private const int TEXT_BUFFER_SIZE = 128;
        private const int DEFAULT_IMAGE_SIZE = 16;
        /// <summary>
        /// Pixel width of the arrow section at the right of a drop-down button. For a button
        /// spanning 0 to 40, the main part spans 0 to 29 and the arrow spans 29 to 40.
        /// </summary>
        private const int DROPDOWN_ARROW_WIDTH = 11;

        /// <summary>
        /// Set only through NcStyle and cleared when the skin engine is unloaded; every paint path
        /// dereferences it.
        /// </summary>
        private ToolBarStyle m_style;
        /// <summary>
        /// Button info cached by toolbar index, filled on demand by GetButtonInfo.
        /// </summary>
        private Native.TBBUTTONINFO[] m_buttons;
        /// <summary>
        /// Zero until the first button image is drawn, then holds the toolbar's image list handle.
        /// </summary>
        private IntPtr m_imageList;
        /// <summary>
        /// Assumed to be 16 by 16 until GetImageList reads the real icon size; both image and text
        /// layout offsets depend on it.
        /// </summary>
        private Size m_imageSize;
        /// <summary>
        /// Window style captured once in OnAttachedToNC. Later style changes are not seen here.
        /// </summary>
        private int m_styleFlags;
        private int m_exStyleFlags;
        /// <summary>
        /// True when the parent returned nonzero to the skin parent query; erasing then uses the
        /// plain control brush.
        /// </summary>
        private bool m_parentIsBar;

        public ToolBarControlEx(IntPtr handle)
            : base(handle)
        {
            m_imageSize = new Size(DEFAULT_IMAGE_SIZE, DEFAULT_IMAGE_SIZE);
            m_buttons = new Native.TBBUTTONINFO[BUTTON_CACHE_SIZE];
        }

        protected override void DefaultWndProc(ref Message m)
        {
            int nMessage = m.Msg;

            switch (nMessage)
            {
                case WM_ERASEBKGND:
                    OnEraseBackground(ref m);
                    break;

                case WM_SKIN_NOTIFY:
                    OnNotify(ref m);
                    break;

                default:
                    base.DefaultWndProc(ref m);
                    break;
            }
        }

        /// <summary>
        /// Erases only the clip box of the DC passed in WParam, but sizes the buffer to the whole
        /// client area so clip coordinates fit inside it. The fill is chosen in order: the control
        /// brush under a bar parent, then the style's background brush for a transparent toolbar,
        /// then the style's full background over the client rect.
        /// </summary>
        private void OnEraseBackground(ref Message m)
        {
            Native.RECT r;

            Native.GetClipBox(m.WParam, out r);
            Rect clipRect = WindowHelper.ToRect(r);

            if (clipRect.HasSize == true)
            {
                Rect clientRect = WindowHelper.GetClientRect(m.HWnd);
                DeviceContext dc = m_style.CreateBuffer(clientRect.Size);

                dc.Begin(m.WParam);

                if (m_parentIsBar == true)
                {
                    dc.FillRect(clipRect,
                        ((ControlStyle)m_style).GetBrush(StyleColor.Control));
                }
                else if ((m_styleFlags & TBSTYLE_TRANSPARENT) != 0)
                {
                    dc.FillRect(clipRect, m_style.BackgroundBrush);
                }
                else
                {
                    m_style.DrawBackground(dc, clientRect, BackgroundState.Normal);
                }

                dc.End(m.WParam);
            }

            // Returning 1 marks the erase as handled even when the clip box was empty, so the
            // default erase never paints over the skin.
            m.Result = new System.IntPtr(1);
        }

        /// <summary>
        /// LParam is first read only as an NMHDR. It is reinterpreted as the larger NMCUSTOMDRAW
        /// only after the code proves it is a custom-draw notification.
        /// </summary>
        private void OnNotify(ref Message m)
        {
            Native.NMHDR header = (Native.NMHDR)Marshal.PtrToStructure(
                m.LParam, typeof(Native.NMHDR));

            // Any other notification falls back to the base handler.
            if (header.code != NM_CUSTOMDRAW)
            {
                base.DefaultWndProc(ref m);
                return;
            }

            Native.NMCUSTOMDRAW draw = (Native.NMCUSTOMDRAW)Marshal.PtrToStructure(
                m.LParam, typeof(Native.NMCUSTOMDRAW));

            if (draw.dwDrawStage == CDDS_PREPAINT)
            {
                // Without CDRF_NOTIFYITEMDRAW the item prepaint stage would never arrive, so no
                // button would be skinned. CDRF_NOTIFYPOSTPAINT is what triggers the separator
                // pass.
                m.Result = new System.IntPtr(CDRF_NOTIFYITEMDRAW | CDRF_NOTIFYPOSTPAINT);
                return;
            }

            if (draw.dwDrawStage == CDDS_PREERASE)
            {
                if (draw.rc.HasSize == true)
                {
                    Rect rect = WindowHelper.ToRect(draw.rc);
                    DeviceContext dc = m_style.CreateBuffer(rect.Size);

                    dc.Begin(draw.hdc);
                    dc.FillRect(rect, m_style.BackgroundBrush);
                    dc.End(draw.hdc);
                }

                // Skips the default erase so the control does not paint over the background just
                // filled.
                m.Result = new System.IntPtr(CDRF_SKIPDEFAULT);
                return;
            }

            if (draw.dwDrawStage == CDDS_POSTPAINT)
            {
                // Separators are redrawn after painting only for flat toolbars; other toolbars
                // keep whatever the item stage left.
                if ((m_styleFlags & TBSTYLE_FLAT) != 0)
                {
                    Rect[] separators = GetSeparatorRects();

                    if (separators != null && draw.rc.HasSize == true)
                    {
                        Rect rect = WindowHelper.ToRect(draw.rc);
                        DeviceContext dc = m_style.CreateBuffer(rect.Size);

                        dc.Begin(draw.hdc);

                        for (int i = 0; i < separators.Length; i++)
                        {
                            // With a transparent toolbar the separator's rectangle is refilled
                            // before the separator is drawn.
                            if ((m_styleFlags & TBSTYLE_TRANSPARENT) != 0)
                            {
                                dc.FillRect(separators[i], m_style.BackgroundBrush);
                            }
                            else
                            {
                                m_style.DrawBackground(dc, separators[i],
                                    BackgroundState.Normal);
                            }

                            m_style.DrawPart(dc, separators[i], ToolBarPart.Separator,
                                BackgroundState.Normal);
                        }

                        dc.End(draw.hdc);
                    }
                }

                // The postpaint stage still returns CDRF_DODEFAULT after the separators are drawn.
                m.Result = new System.IntPtr(CDRF_DODEFAULT);
                return;
            }

            if (draw.dwDrawStage == CDDS_ITEMPREPAINT)
            {
                if (draw.rc.HasSize == true)
                {
                    Rect clientRect = WindowHelper.GetClientRect(Handle);
                    DeviceContext dc = m_style.CreateBuffer(clientRect.Size);

                    dc.Begin(draw.hdc);

                    // dwItemSpec carries the button's command id, which must be mapped to an index
                    // because button info is fetched by index.
                    int index = CommandToIndex((int)draw.dwItemSpec.ToInt64());
                    Native.TBBUTTONINFO info = GetButtonInfo(index);
                    Rect itemRect = WindowHelper.ToRect(draw.rc);
                    ToolBarPart part;

                    // The drop-down test comes before the separator test, so a style with both
                    // bits is drawn as a drop-down.
                    if ((info.fsStyle & (TBSTYLE_DROPDOWN | BTNS_WHOLEDROPDOWN)) != 0)
                    {
                        part = ToolBarPart.DropDown;
                    }
                    else if ((info.fsStyle & TBSTYLE_SEP) != 0)
                    {
                        part = ToolBarPart.Separator;
                    }
                    else
                    {
                        part = ToolBarPart.Button;
                    }

                    if (part != ToolBarPart.Separator)
                    {
                        ButtonDrawState state;
                        int itemState = draw.uItemState;

                        // The tests give precedence to disabled, then pressed, then checked (split
                        // by hot), then hot, then normal. For example, an item that is both
                        // selected and hot draws as Pressed.
                        if ((itemState & CDIS_DISABLED) != 0)
                        {
                            state = ButtonDrawState.Disabled;
                        }
                        else if ((itemState & CDIS_SELECTED) != 0)
                        {
                            state = ButtonDrawState.Pressed;
                        }
                        else if ((itemState & CDIS_CHECKED) != 0)
                        {
                            if ((itemState & CDIS_HOT) != 0)
                            {
                                state = ButtonDrawState.CheckedHot;
                            }
                            else
                            {
                                state = ButtonDrawState.Checked;
                            }
                        }
                        else if ((itemState & CDIS_HOT) != 0)
                        {
                            state = ButtonDrawState.Hot;
                        }
                        else
                        {
                            state = ButtonDrawState.Normal;
                        }

                        // The frame and image are drawn first, and the text is drawn on top
                        // afterwards.
                        DrawButton(dc, part, ref info, Rect.Convert(itemRect), state);

                        if (info.pszText != "")
                        {
                            DrawButtonText(dc, part, ref info, Rect.Convert(itemRect), state);
                        }
                    }

                    dc.End(draw.hdc);
                }

                // Every item, separators included, skips native drawing. Separator items are
                // therefore left blank here and only filled in by the flat postpaint pass.
                m.Result = new System.IntPtr(CDRF_SKIPDEFAULT);
                return;
            }

            // Any other draw stage gets default processing.
            m.Result = new System.IntPtr(CDRF_DODEFAULT);
        }

        /// <summary>
        /// The setter casts to ToolBarStyle, so assigning another type throws before the base class
        /// sees the value.
        /// </summary>
        public override Object NcStyle
        {
            get { return m_style; }
            set
            {
                m_style = (ToolBarStyle)value;
                base.NcStyle = value;
            }
        }

        /// <summary>
        /// When the skin engine is unloading and IsList is false, the style and button cache are
        /// dropped before the base cleanup runs.
        /// </summary>
        protected override void OnPreFreeLibrary(bool skinEngine)
        {
            if (skinEngine == true && IsList == false)
            {
                m_style = null;
                m_buttons = null;
            }

            base.OnPreFreeLibrary(skinEngine);
        }

        /// <summary>
        /// The base attach runs first, then the style flags and parent type are read for later
        /// painting.
        /// </summary>
        protected override void OnAttachedToNC(IntPtr handle)
        {
            base.OnAttachedToNC(handle);

            m_styleFlags = WindowHelper.GetWindowLong(handle, GWL_STYLE);
            m_exStyleFlags = WindowHelper.GetWindowLong(handle, GWL_EXSTYLE);

            if (Native.SendMessage(Native.GetParent(handle),
                WM_SKIN_PARENTQUERY, 0, 0) != 0)
            {
                m_parentIsBar = true;
            }
        }

        /// <summary>
        /// Walks every button by index and collects the item rectangles of the separators. It
        /// returns null when there are none, otherwise an exactly sized array. With 40 separators,
        /// the array starts at 32, doubles to 64 on the 33rd, and 40 entries are copied out.
        /// </summary>
        private Rect[] GetSeparatorRects()
        {
            Rect[] separators = null;
            Rect[] result = null;
            int count = 0;

            for (int buttonCount = GetButtonCount(), i = 0; i < buttonCount; i++)
            {
                if ((GetButtonInfo(i).fsStyle & TBSTYLE_SEP) != 0)
                {
                    if (separators == null)
                    {
                        separators = new Rect[SEPARATOR_CAPACITY];
                    }
                    else if (count == separators.Length)
                    {
                        Array.Resize(ref separators, count * 2);
                    }

                    separators[count++] = GetItemRect(i);
                }
            }

            if (count > 0)
            {
                result = new Rect[count];
                Array.Copy(separators, result, count);
            }

            return result;
        }

        /// <summary>
        /// A drop-down button is split into a main part and an arrow part. The image is placed
        /// inside the part's content margins and centred in an area six pixels larger than the
        /// icon. For a 40 by 30 rect at the origin with a 16 pixel icon in a non-list toolbar, the
        /// area is 40 by 22, giving x = (40 - 16) / 2 = 12 and y = (22 - 16) / 2 = 3.
        /// </summary>
        private void DrawButton(DeviceContext dc, ToolBarPart part,
            ref Native.TBBUTTONINFO info, Rectangle rect, ButtonDrawState state)
        {
            if (part != ToolBarPart.DropDown)
            {
                m_style.DrawButton(dc, Rect.Convert(rect), part, state);
            }
            else
            {
                m_style.DrawButton(dc, new Rect(rect.Left, rect.Top,
                    rect.Right - DROPDOWN_ARROW_WIDTH, rect.Bottom),
                    ToolBarPart.DropDownMain, state);
                m_style.DrawButton(dc, new Rect(rect.Right - DROPDOWN_ARROW_WIDTH,
                    rect.Top, rect.Right, rect.Bottom),
                    ToolBarPart.DropDownArrow, state);
            }

            // A negative image index means the button has no image.
            if (info.iImage >= 0)
            {
                TelsaNex.Drawing.Margins margins = m_style.GetContentMargins(part);

                // Margins are applied only if they are smaller than the rect in both directions;
                // otherwise the full rect is used.
                if (margins.Width < rect.Width && margins.Height < rect.Height)
                {
                    rect = Rectangle.FromLTRB(rect.Left + margins.Left,
                        rect.Top + margins.Top, rect.Right - margins.Right,
                        rect.Bottom - margins.Bottom);
                }

                if (m_imageList == IntPtr.Zero)
                {
                    m_imageList = GetImageList();
                }

                Rect imageArea;

                // Without TBSTYLE_LIST the image sits above the text, so its area spans the full
                // width. In list style it sits left of the text and spans the full height.
                if ((m_styleFlags & TBSTYLE_LIST) == 0)
                {
                    imageArea = new Rect(NativePoint.FromPoint(rect.Location),
                        rect.Width, m_imageSize.Height + 6);
                }
                else
                {
                    imageArea = new Rect(NativePoint.FromPoint(rect.Location),
                        m_imageSize.Width + 6, rect.Height);
                }

                int drawStyle = ILD_TRANSPARENT;

                if (part != ToolBarPart.DropDown)
                {
                    Native.ImageList_Draw(m_imageList, info.iImage, dc.Handle,
                        rect.X + (imageArea.Width - m_imageSize.Width) / 2,
                        rect.Y + (imageArea.Height - m_imageSize.Height) / 2,
                        drawStyle);
                    // Returning here keeps non-drop-down buttons out of the left-aligned placement
                    // below.
                    return;
                }

                // A drop-down image is placed 2 pixels from the left instead of centred, keeping
                // it clear of the arrow section.
                Native.ImageList_Draw(m_imageList, info.iImage, dc.Handle,
                    rect.X + 2,
                    rect.Y + (imageArea.Height - m_imageSize.Height) / 2,
                    drawStyle);
            }
        }

        /// <summary>
        /// Wrapable toolbars word-break their text and others end it with an ellipsis. Without list
        /// style the text starts 4 pixels below the image and is centred horizontally; in list
        /// style it starts 4 pixels right of the image and is centred vertically. With a 16 pixel
        /// image, text begins 20 pixels from the top in the first case.
        /// </summary>
        private void DrawButtonText(DeviceContext dc, ToolBarPart part,
            ref Native.TBBUTTONINFO info, Rectangle rect, ButtonDrawState state)
        {
            Rect textRect;
            uint format = DT_NOCLIP;

            if ((m_styleFlags & TBSTYLE_WRAPABLE) == 0)
            {
                format |= DT_END_ELLIPSIS;
            }
            else
            {
                format |= DT_WORDBREAK;
            }

            if ((m_styleFlags & TBSTYLE_LIST) == 0)
            {
                format |= DT_CENTER;
                textRect = new Rect(rect.Left, rect.Top + m_imageSize.Height + 4,
                    rect.Right, rect.Bottom);
            }
            else
            {
                format |= DT_VCENTER;
                textRect = new Rect(rect.Left + m_imageSize.Width + 4, rect.Top,
                    rect.Right, rect.Bottom);
            }

            m_style.DrawText(dc, info.pszText, textRect, part, null, format, state);
        }

        private int GetButtonCount()
        {
            return Native.SendMessage(Handle, TB_BUTTONCOUNT, 0, 0);
        }

        /// <summary>
        /// When a list exists, its background colour is set to the style's image back colour and
        /// its icon size replaces m_imageSize. A zero handle leaves the 16 by 16 default in place.
        /// </summary>
        private IntPtr GetImageList()
        {
            IntPtr hImageList = Native.SendMessagePtr(Handle, TB_GETIMAGELIST, 0,
                IntPtr.Zero);

            if (hImageList != IntPtr.Zero)
            {
                Native.ImageList_SetBkColor(hImageList, m_style.ImageBackColor.Win32Color);

                int cx = 0;
                int cy = 0;

                Native.ImageList_GetIconSize(hImageList, ref cx, ref cy);
                m_imageSize = new Size(cx, cy);
            }

            return hImageList;
        }

        private int CommandToIndex(int command)
        {
            return Native.SendMessage(Handle, TB_COMMANDTOINDEX, command, 0);
        }

        private Rect GetItemRect(int index)
        {
            Native.RECT r = default(Native.RECT);

            Native.SendMessage(Handle, TB_GETITEMRECT, index, ref r);

            return WindowHelper.ToRect(r);
        }

        /// <summary>
        /// The cache grows to hold the index. A slot whose lParam is zero is fetched by index with
        /// TB_GETBUTTONINFOW, asking for size, style, state, text and image into a preallocated
        /// text buffer, and the result is stored in the slot.
        /// </summary>
        private Native.TBBUTTONINFO GetButtonInfo(int index)
        {
            if (index >= m_buttons.Length)
            {
                Array.Resize(ref m_buttons, index + 1);
            }

            if (m_buttons[index].lParam == IntPtr.Zero)
            {
                Native.TBBUTTONINFO item = default(Native.TBBUTTONINFO);

                item.cbSize = Marshal.SizeOf(typeof(Native.TBBUTTONINFO));
                item.dwMask = TBIF_BYINDEX | TBIF_SIZE | TBIF_STYLE |
                    TBIF_STATE | TBIF_TEXT | TBIF_IMAGE;
                item.pszText = new string('\0', TEXT_BUFFER_SIZE);
                item.cchText = TEXT_BUFFER_SIZE - 1;

                Native.SendMessage(Handle, TB_GETBUTTONINFOW, index, ref item);
                m_buttons[index] = item;

                item.lParam = new IntPtr(-1);
            }

            return m_buttons[index];
        }
    }
}
