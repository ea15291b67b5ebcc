/*
 * Wraps native calls so callers use Windows-named structures instead of CD's types. Each wrapper
 * that takes a structure copies it into CD's form, makes the call, and copies the results back
 * into the caller's structure. The other wrappers pass their arguments straight through. Return
 * values come back unchanged.
 */
using System;

namespace A
{
    /// <summary>
    /// Readable names of the user32, gdi32 and comctl32 calls in CD, with the structures under
    /// their Windows names and fields; each call is handed on to CD's declaration.
    /// </summary>
    internal static class Native
    {
        /// <summary>RECT, as CD.WB.</summary>
        public struct RECT
        {
            public int left;
            public int top;
            public int right;
            public int bottom;

            /// <summary>
            /// The size must be strictly positive on both axes. For example, left 10 and right 10
            /// give zero width, so HasSize is false.
            /// </summary>
            public bool HasSize => this.right > this.left && this.bottom > this.top;

            /// <summary>
            /// CD.WB's fields eq, er, es and et map in that order to left, top, right and bottom.
            /// </summary>
            internal static RECT From(CD.WB rect)
            {
                RECT result = new RECT();
                result.left = rect.eq;
                result.top = rect.er;
                result.right = rect.es;
                result.bottom = rect.et;
                return result;
            }
        }

        /// <summary>NMHDR, as CD.TC.</summary>
        public struct NMHDR
        {
            public IntPtr hwndFrom;
            public IntPtr idFrom;
            public int code;
        }

        /// <summary>NMCUSTOMDRAW, as CD.UC.</summary>
        public struct NMCUSTOMDRAW
        {
            public NMHDR hdr;
            public int dwDrawStage;
            public IntPtr hdc;
            public RECT rc;
            public IntPtr dwItemSpec;
            public int uItemState;
            public IntPtr lItemlParam;
        }

        /// <summary>TBBUTTONINFO, as CD.MC.</summary>
        public struct TBBUTTONINFO
        {
            public int cbSize;
            public uint dwMask;
            public int idCommand;
            public int iImage;
            public byte fsState;
            public byte fsStyle;
            public short cx;
            public IntPtr lParam;
            public string pszText;
            public int cchText;
        }

        /// <summary>
        /// The box is copied out after the call. Callers get a RECT even when the result reports no
        /// clip region.
        /// </summary>
        public static int GetClipBox(IntPtr hdc, out RECT rect)
        {
            CD.WB box;
            int result = CD.D(hdc, out box);
            rect = RECT.From(box);
            return result;
        }

        public static IntPtr GetParent(IntPtr hWnd) => CD.zf(hWnd);

        public static int SendMessage(IntPtr hWnd, uint message, int wParam, int lParam) => CD.A(hWnd, message, wParam, lParam);

        /// <summary>
        /// The rectangle is copied back after the call, so changes the receiving window makes to it
        /// reach the caller.
        /// </summary>
        public static IntPtr SendMessage(IntPtr hWnd, uint message, int wParam, ref RECT rect)
        {
            CD.WB native = new CD.WB(rect.left, rect.top, rect.right, rect.bottom);
            IntPtr result = CD.A(hWnd, message, wParam, ref native);
            rect = RECT.From(native);
            return result;
        }

        /// <summary>
        /// All ten fields go in, but only eight come back. cbSize and dwMask are input only, so the
        /// caller's values for them are kept.
        /// </summary>
        public static IntPtr SendMessage(IntPtr hWnd, uint message, int wParam, ref TBBUTTONINFO info)
        {
            CD.MC native = new CD.MC();
            native.A = info.cbSize;
            native.fw = info.dwMask;
            native.B = info.idCommand;
            native.C = info.iImage;
            native.fx = info.fsState;
            native.fy = info.fsStyle;
            native.fz = info.cx;
            native.ga = info.lParam;
            native.gb = info.pszText;
            native.D = info.cchText;
            IntPtr result = CD.A(hWnd, message, wParam, ref native);
            info.idCommand = native.B;
            info.iImage = native.C;
            info.fsState = native.fx;
            info.fsStyle = native.fy;
            info.cx = native.fz;
            info.lParam = native.ga;
            info.pszText = native.gb;
            info.cchText = native.D;
            return result;
        }

        public static IntPtr SendMessagePtr(IntPtr hWnd, uint message, int wParam, IntPtr lParam) => CD.B(hWnd, message, wParam, lParam);

        /// <summary>
        /// The uint goes through IntPtr's long constructor. In a 32-bit process, a value above
        /// int.MaxValue throws OverflowException.
        /// </summary>
        public static IntPtr SendMessagePtr(IntPtr hWnd, uint message, int wParam, uint lParam) => CD.B(hWnd, message, wParam, new IntPtr(lParam));

        public static bool ImageList_Draw(IntPtr imageList, int index, IntPtr hdc, int x, int y, int style) => CD.O(imageList, index, hdc, x, y, style);

        public static int ImageList_SetBkColor(IntPtr imageList, int color) => CD.S(imageList, color);

        /// <summary>
        /// The image list's icon width and height are written into cx and cy. Their values on entry
        /// are overwritten.
        /// </summary>
        public static bool ImageList_GetIconSize(IntPtr imageList, ref int cx, ref int cy) => CD.Y(imageList, ref cx, ref cy);
    }
}
