using System;
using System.Runtime.InteropServices;

namespace A
{
    /// <summary>
    /// Window style of a window being skinned: D holds the style word (GWL_STYLE) and E the
    /// extended style word (GWL_EXSTYLE); the flags read single bits of them.
    /// </summary>
    internal sealed class XG
    {
        private int style;
        private int exStyle;
        private IntPtr owner;
        private bool fromWindow;

        /// <summary>CREATESTRUCT, as WM_CREATE carries it.</summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct CreateStruct
        {
            public IntPtr CreateParams;
            public IntPtr Instance;
            public IntPtr Menu;
            public IntPtr Parent;
            public int Height;
            public int Width;
            public int Y;
            public int X;
            public int Style;
            public IntPtr Name;
            public IntPtr ClassName;
            public int ExStyle;
        }

        private XG() { }

        /// <summary>
        /// Reads the style words of a live window.
        /// </summary>
        public XG(IntPtr hWnd)
        {
            this.style = J.D(hWnd, -16);
            this.exStyle = J.D(hWnd, -20);
            this.owner = CD.F(hWnd, 4u);
            this.fromWindow = true;
        }

        /// <summary>
        /// The style of a window being created, from the WM_CREATE parameters the window hook
        /// reports: lParam points at the window's CREATESTRUCT.
        /// </summary>
        public XG(IntPtr wParam, IntPtr lParam)
        {
            if (lParam != IntPtr.Zero)
            {
                CreateStruct create = (CreateStruct)Marshal.PtrToStructure(lParam, typeof(CreateStruct));
                this.style = create.Style;
                this.exStyle = create.ExStyle;
                this.owner = create.Parent;
            }
            this.fromWindow = true;
        }

        /// <summary>
        /// A fresh empty style, for the caller to fill in.
        /// </summary>
        public static XG QB => new XG();

        public int D { get => style; set => style = value; }
        public int E { get => exStyle; set => exStyle = value; }

        /// <summary>Built from a window rather than filled in by the caller.</summary>
        public bool F => fromWindow;
        /// <summary>WS_BORDER.</summary>
        public bool G => (style & 0x00800000) != 0;
        /// <summary>WS_CAPTION (border and dialog frame together).</summary>
        public bool H => (style & 0x00C00000) == 0x00C00000;
        /// <summary>WS_CHILD.</summary>
        public bool I => (style & 0x40000000) != 0;
        /// <summary>WS_HSCROLL.</summary>
        public bool O => (style & 0x00100000) != 0;
        /// <summary>WS_VSCROLL.</summary>
        public bool P => (style & 0x00200000) != 0;
        /// <summary>WS_MAXIMIZEBOX.</summary>
        public bool R => (style & 0x00010000) != 0;
        /// <summary>WS_MINIMIZEBOX.</summary>
        public bool S => (style & 0x00020000) != 0;
        /// <summary>WS_SYSMENU.</summary>
        public bool T => (style & 0x00080000) != 0;
        /// <summary>WS_THICKFRAME.</summary>
        public bool Z => (style & 0x00040000) != 0;
        /// <summary>The window has an owner (or, for a child, a parent).</summary>
        public bool BB => owner != IntPtr.Zero;
        /// <summary>WS_EX_CONTEXTHELP.</summary>
        public bool EB => (exStyle & 0x00000400) != 0;
        /// <summary>WS_EX_CLIENTEDGE.</summary>
        public bool FB => (exStyle & 0x00000200) != 0;
        /// <summary>WS_DLGFRAME.</summary>
        public bool HB => (style & 0x00400000) != 0;
        /// <summary>WS_EX_DLGMODALFRAME.</summary>
        public bool IB => (exStyle & 0x00000001) != 0;
        /// <summary>WS_EX_TOOLWINDOW.</summary>
        public bool JB => (exStyle & 0x00000080) != 0;
        /// <summary>Has a frame of any kind (border, dialog frame or sizing frame).</summary>
        public bool PB => (style & 0x00C40000) != 0;
    }
}
