/*
 * Skins a native tree view's frame, colours and scroll bar styles through a TreeViewStyle. On
 * attach it reads the style flags, recalculates the frame, and sends itself the skin colour
 * message. That message pushes the style's window, window-text and gray-text colours into the
 * tree's background, text and line colours. The frame kind is chosen the same way in OnCalcs and
 * OnPaint: edge extended styles first, then WS_BORDER.
 */
using System;

namespace TelsaNex.Win
{
    internal sealed class TreeViewControlEx : ScrollBarControl
    {
        private const int WM_SKIN_UPDATECOLORS = 0x3908;
        private const int WM_SKIN_NOTIFY = 0x9400;

        private const uint TVM_SETBKCOLOR = 0x111D;
        private const uint TVM_SETTEXTCOLOR = 0x111E;
        private const uint TVM_SETLINECOLOR = 0x1128;

        private const int GWL_STYLE = -16;
        private const int GWL_EXSTYLE = -20;

        private const int WS_BORDER = 0x00800000;
        private const int WS_VSCROLL = 0x00200000;
        private const int WS_HSCROLL = 0x00100000;
        private const int WS_EX_CLIENTEDGE = 0x00000200;
        private const int WS_EX_STATICEDGE = 0x00020000;

        private TreeViewStyle m_style;
        private int m_styleFlags;
        private int m_dwExStyle;

        public TreeViewControlEx(IntPtr handle)
            : base(handle, new ScrollBarStrategy())
        {
        }

        protected override void DefaultWndProc(ref Message m)
        {
            int nMessage = m.Msg;

            switch (nMessage)
            {
                case WM_SKIN_UPDATECOLORS:
                    OnUpdateColors(ref m);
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
        /// Requires m_style to be set, since all three colours are read from it through
        /// ControlStyle.
        /// </summary>
        private void OnUpdateColors(ref Message m)
        {
            Native.SendMessage(Handle, TVM_SETBKCOLOR, 0,
                ((ControlStyle)m_style).GetColor(StyleColor.Window).Win32Color);
            Native.SendMessage(Handle, TVM_SETTEXTCOLOR, 0,
                ((ControlStyle)m_style).GetColor(StyleColor.WindowText).Win32Color);
            Native.SendMessage(Handle, TVM_SETLINECOLOR, 0,
                ((ControlStyle)m_style).GetColor(StyleColor.GrayText).Win32Color);
        }

        /// <summary>
        /// The skin notify message gets a fixed result with no further processing.
        /// </summary>
        private void OnNotify(ref Message m)
        {
            m.Result = new System.IntPtr(0x1000000);
        }

        public override Object NcStyle
        {
            get { return m_style; }
            set
            {
                m_style = (TreeViewStyle)value;
                base.NcStyle = value;
            }
        }

        /// <summary>
        /// When the skin engine is unloading and IsList is false, the style is dropped before the
        /// base cleanup runs.
        /// </summary>
        protected override void OnPreFreeLibrary(bool skinEngine)
        {
            if (skinEngine == true && IsList == false)
            {
                m_style = null;
            }

            base.OnPreFreeLibrary(skinEngine);
        }

        protected override void OnAttachedToNC(IntPtr handle)
        {
            base.OnAttachedToNC(handle);

            m_styleFlags = WindowHelper.GetWindowLong(handle, GWL_STYLE);
            m_dwExStyle = WindowHelper.GetWindowLong(handle, GWL_EXSTYLE);

            // The frame is updated after the flags are read so the frame calculation sees them.
            // The colour message follows so the tree starts with skinned colours.
            UpdateFrame();
            Native.SendMessagePtr(handle, (uint)WM_SKIN_UPDATECOLORS, 0, 0U);
        }

        /// <summary>
        /// An edge style wins over WS_BORDER. A tree with both a client edge and a border uses the
        /// style's ClientEdgeStyle, a border alone is flat, and neither gives the background style.
        /// </summary>
        protected override void OnCalcs(CalcsState s)
        {
            base.OnCalcs(s);

            if ((m_dwExStyle & (WS_EX_CLIENTEDGE | WS_EX_STATICEDGE)) != 0)
            {
                s.Style = m_style.ClientEdgeStyle;
            }
            else if ((m_styleFlags & WS_BORDER) != 0)
            {
                s.Style = NcStateStyle.Flat;
            }
            else
            {
                s.Style = NcStateStyle.Background;
            }
        }

        /// <summary>
        /// The edge or border is drawn before the base paint, using the same precedence as OnCalcs.
        /// </summary>
        protected override void OnPaint(DeviceContext dc, Rect controlRect,
            IntPtr param)
        {
            if ((m_dwExStyle & (WS_EX_CLIENTEDGE | WS_EX_STATICEDGE)) != 0)
            {
                m_style.DrawClientEdge(dc, controlRect, FrameState.Normal);
            }
            else if ((m_styleFlags & WS_BORDER) != 0)
            {
                dc.DrawBorder(controlRect, ColorIndex.WindowFrame);
            }

            base.OnPaint(dc, controlRect, param);
        }

        /// <summary>
        /// A scroll bar is visible only when its page is smaller than its range; for example, page
        /// 10 with range 10 hides it. The style bit is changed and the frame recalculated only when
        /// visibility actually flips, and nothing changes while SuppressScrollStyle is set.
        /// </summary>
        protected override void OnScrollBarChanged(ScrollBarState state)
        {
            if (SuppressScrollStyle == false)
            {
                int style = WindowHelper.GetWindowLong(Handle, GWL_STYLE);
                bool visible = state.Page < state.Range;

                if (visible != state.Visible)
                {
                    state.Visible = visible;

                    int flag = state.Kind == ScrollBarKind.Vertical ?
                        WS_VSCROLL : WS_HSCROLL;

                    if (visible == true)
                    {
                        style |= flag;
                    }
                    else
                    {
                        style &= ~flag;
                    }

                    WindowHelper.SetWindowLong(Handle, GWL_STYLE, style);
                    UpdateFrame();
                }
            }
        }
    }
}
