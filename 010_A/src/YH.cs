/*
 * Handles messages for a window that receives button messages (BM_SETCHECK, BM_SETSTATE) and draws
 * the whole control itself on WM_PAINT into a buffer from renderer. It tracks focus, hover,
 * pressed state, check state and UI-state flags in fields. Most state messages go to base.QJ
 * first, then update a field and call ZJ or YJ. UJ seeds text, style, focus and check state from
 * the handle. Paint combines these into one PK state and a format mask, lays out glyph and text
 * from the style bits, and copies the clipped buffer to the device context.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using System.Drawing;

namespace A
{
    internal sealed class YH : a
    {
        //////////////////////////////////////////////////////////////////////
        //
        // Private variables.
        //
        //////////////////////////////////////////////////////////////////////

        private I renderer;
        /// <summary>
        /// Flag set: LG.B is set on the first mouse move, LG.C by BM_SETSTATE with 1 or a move with
        /// bit 0 of m.C set, and mouse leave stores LG.A.
        /// </summary>
        private LG buttonState;
        private string text;
        /// <summary>
        /// Only 1 and 2 change the painted state; any other value paints as unchecked.
        /// </summary>
        private int checkState;
        /// <summary>
        /// Window style bits read in UJ; paint tests the bits commented there as BS_LEFTTEXT,
        /// BS_TOP, BS_BOTTOM and BS_RIGHT.
        /// </summary>
        private int style;
        private bool hideAccelerators;
        private bool hideFocus;
        private bool focused;
        /// <summary>
        /// Keeps TME_LEAVE from being requested again on every move until WM_MOUSELEAVE clears it.
        /// </summary>
        private bool trackingMouse;
        private DJ lastTextBounds;

        //////////////////////////////////////////////////////////////////////
        //
        // Constructors.
        //
        //////////////////////////////////////////////////////////////////////

        public YH(IntPtr A)
            : base(A)
        {
            // Both cues start hidden until a WM_UPDATEUISTATE clears them.
            hideAccelerators = true;
            hideFocus = true;
        }

        //////////////////////////////////////////////////////////////////////

        protected override void QJ(ref N A)
        {
            switch (A.ac)
            {
                case 0x0007:                // WM_SETFOCUS
                    HandleSetFocus(ref A);
                    break;

                case 0x0008:                // WM_KILLFOCUS
                    HandleKillFocus(ref A);
                    break;

                case 0x000A:                // WM_ENABLE
                    this.HandleEnable(ref A);
                    break;

                case 0x000C:                // WM_SETTEXT
                    this.HandleSetText(ref A);
                    break;

                case 0x000F:                // WM_PAINT
                    HandlePaint(ref A);
                    break;

                case 0x0014:                // WM_ERASEBKGND
                    HandleEraseBackground(ref A);
                    break;

                case 0x00F1:                // BM_SETCHECK
                    this.HandleSetCheck(ref A);
                    break;

                case 0x00F3:                // BM_SETSTATE
                    this.HandleSetState(ref A);
                    break;

                case 0x0128:                // WM_UPDATEUISTATE
                    this.HandleUpdateUIState(ref A);
                    break;

                case 0x0200:                // WM_MOUSEMOVE
                    this.HandleMouseMove(ref A);
                    break;

                case 0x02A3:                // WM_MOUSELEAVE
                    this.HandleMouseLeave(ref A);
                    break;

                default:
                    base.QJ(ref A);
                    break;
            }
        }
        
        //////////////////////////////////////////////////////////////////////

        private void HandlePaint(ref N m)
        {
            CD.KC paintStruct;
            // CD.A here pairs with CD.yq at the end, which runs whether or not anything is drawn.
            IntPtr hdc = CD.A(m.A, out paintStruct);
            DJ clipBounds = J.M(paintStruct.fr);
            // Drawing happens only when clipBounds.J holds; the buffer is sized to the client area
            // and clipped to the update region.
            if (clipBounds.J)
            {
                DJ clientBounds = J.Y(m.A);
                QJ buffer = renderer.IB(clientBounds.SB);
                buffer.BB(clipBounds);

                PK state;
                // When CD.yx fails the state is PK.D. Otherwise pressed (LG.C) wins over hover
                // (LG.B), and neither gives PK.A.
                if (!CD.yx(m.A))
                {
                    state = PK.D;
                }
                else
                {
                    if ((buttonState & LG.C) != 0)
                    {
                        state = PK.C;
                    }
                    else if ((buttonState & LG.B) != 0)
                    {
                        state = PK.B;
                    }
                    else
                    {
                        state = PK.A;
                    }
                }

                // The check state shifts the base state by 4 or 8. For example, hovered and
                // checked gives (int)PK.B + 4, and hovered with check state 2 gives (int)PK.B + 8.
                if (this.checkState == 1)
                {
                    state = (PK)((int)state + 4);
                }
                else if (this.checkState == 2)
                {
                    state = (PK)((int)state + 8);
                }

                this.ZL(buffer, clientBounds, clipBounds);

                DJ textBounds = clientBounds;
                // Starts as word-break and no-clip; the branches below add the prefix, vertical
                // and right flags.
                uint format = 0x0110;                   // DT_WORDBREAK | DT_NOCLIP

                if (hideAccelerators)
                {
                    format |= 0x00100000;               // DT_HIDEPREFIX
                }

                System.Drawing.ContentAlignment alignment;
                // With text on the right, the text box starts renderer.QC.Width + 4 past HB, so a
                // glyph width of 13 moves it 17 units. With BS_LEFTTEXT, LB is pulled in by the
                // same amount instead.
                if ((style & 0x0020) == 0)              // BS_LEFTTEXT
                {
                    textBounds.HB += (renderer.QC.Width + 4);
                    if ((style & 0x0400) != 0)          // BS_TOP
                    {
                        alignment = System.Drawing.ContentAlignment.TopLeft;
                    }
                    else if ((style & 0x0800) != 0)     // BS_BOTTOM
                    {
                        format |= 0x0008;               // DT_BOTTOM
                        alignment = System.Drawing.ContentAlignment.BottomLeft;
                    }
                    else
                    {
                        format |= 0x0004;               // DT_VCENTER
                        alignment = System.Drawing.ContentAlignment.MiddleLeft;
                    }
                }
                else
                {
                    textBounds.LB -= (renderer.QC.Width + 4);
                    if ((style & 0x0400) != 0)          // BS_TOP
                    {
                        alignment = System.Drawing.ContentAlignment.TopRight;
                    }
                    else if ((style & 0x0800) != 0)     // BS_BOTTOM
                    {
                        format |= 0x0008;               // DT_BOTTOM
                        alignment = System.Drawing.ContentAlignment.BottomRight;
                    }
                    else
                    {
                        format |= 0x0004;               // DT_VCENTER
                        alignment = System.Drawing.ContentAlignment.MiddleRight;
                    }
                    // BS_RIGHT only adds DT_RIGHT when the text is on the left side of the glyph.
                    if ((style & 0x0200) != 0)          // BS_RIGHT
                    {
                        format |= 0x0002;               // DT_RIGHT
                    }
                }

                // The glyph uses the alignment chosen above, while text placement uses format.
                this.renderer.MC(buffer, clientBounds, alignment, state);

                if (this.text != null)
                {
                    // Updated only when there is text to draw.
                    lastTextBounds = textBounds;
                    this.renderer.NC(buffer, this.text, textBounds, null, format, TI.N, state);
                }

                // The focus cue is drawn only while focused and after WM_UPDATEUISTATE has cleared
                // hideFocus; P(1) is applied to the text bounds first.
                if (focused && !hideFocus)
                {
                    textBounds.P(1);
                    this.renderer.PC(buffer, this.text, textBounds, null, format);
                }
                
                buffer.XB(hdc, clipBounds);
            }

            CD.yq(m.A, ref paintStruct);
            // The result is zero because the message is fully handled here.
            m.D = IntPtr.Zero;
        }

        private void HandleEraseBackground(ref N m)
        {
            // Nonzero tells Windows the background is erased; WM_PAINT covers the whole client
            // area from the buffer.
            m.D = new System.IntPtr(1);
        }

        private void HandleSetText(ref N m)
        {
            // m.B is read as a string pointer and stored for painting; base.QJ is not called, so
            // the message goes no further through this chain.
            this.text = Marshal.PtrToStringAuto(m.B);
            this.ZJ();

            // Suppress.
            m.D = new System.IntPtr(1);
        }

        private void HandleUpdateUIState(ref N m)
        {
            // Action 1 sets and action 2 clears the flags named by the bits (2 for accelerators, 1
            // for focus); any other action changes neither before the message goes to base.QJ.
            int action = J.K(m.C);
            int flags = J.L(m.C);

            if (action == 1)
            {
                if ((flags & 2) != 0)
                {
                    hideAccelerators = true;
                }
                if ((flags & 1) != 0)
                {
                    hideFocus = true;
                }
            }
            else if (action == 2)
            {
                if ((flags & 2) != 0)
                {
                    hideAccelerators = false;
                }
                if ((flags & 1) != 0)
                {
                    hideFocus = false;
                }
            }
            base.QJ(ref m);
        }

        private void HandleSetState(ref N m)
        {
            base.QJ(ref m);

            // Only the value 1 keeps LG.C; any other value clears it, and hover is unaffected.
            if (J.p(m.C) == 1)
            {
                buttonState |= LG.C;
            }
            else
            {
                buttonState &= ~LG.C;
            }

            this.ZJ();
        }

        private void HandleSetCheck(ref N m)
        {
            base.QJ(ref m);

            // Stored as sent and applied to the painted state on the repaint ZJ requests.
            this.checkState = J.p(m.C);
            this.ZJ();
        }
        
        private void HandleEnable(ref N m)
        {
            base.QJ(ref m);

            this.ZJ();
        }

        private void HandleSetFocus(ref N m)
        {
            base.QJ(ref m);
            focused = true;
        }

        private void HandleKillFocus(ref N m)
        {
            base.QJ(ref m);
            focused = false;
        }

        private void HandleMouseMove(ref N m)
        {
            base.QJ(ref m);

            // Only the first move after buttonState is zero sets hover, and pressed too if bit 0
            // of m.C is set, so later moves do not repaint.
            if (buttonState == 0)
            {
                buttonState = LG.B;

                if ((J.p(m.C) & 1) != 0)
                {
                    buttonState |= LG.C;
                }

                this.YJ( );
            }

            // CD.IC gets its own size, the window handle and TME_LEAVE, so Windows sends
            // WM_MOUSELEAVE once the cursor leaves.
            if (!trackingMouse)
            {
                CD.IC trackEvent;

                trackEvent = new CD.IC();
                trackEvent.A = (uint)Marshal.SizeOf(typeof(CD.IC));
                trackEvent.fp = m.A;
                trackEvent.B = 2;                       // TME_LEAVE
                trackEvent.C = 0;

                CD.A(ref trackEvent);
                trackingMouse = true;
            }
        }

        private void HandleMouseLeave(ref N m)
        {
            // Clears hover and pressed state and re-arms tracking for the next move; base.QJ is
            // not called.
            buttonState = LG.A;
            trackingMouse = false;
            this.YJ();
        }

        //////////////////////////////////////////////////////////////////////
        //
        // Override.
        //
        //////////////////////////////////////////////////////////////////////

        public override object GJ
        {
            get { return renderer; }
            set { renderer = (I)value; base.GJ = value; }
        }

        //////////////////////////////////////////////////////////////////////

        protected override void RJ(bool A)
        {
            // Clears the text and renderer only for RJ(true) while KJ is false, before base.RJ
            // runs.
            if (A && !KJ)
            {
                text = null;

                renderer = null;
            }
            base.RJ(A);
        }

        //////////////////////////////////////////////////////////////////////

        protected override void UJ(IntPtr A)
        {
            base.UJ(A);
            // Seeds the fields from the live window: text, style (GWL_STYLE), and check state
            // (BM_GETCHECK).
            text = J.Q(A);
            style = J.D(A, -16);                        // GWL_STYLE
            // The control counts as focused when CD.ze() returns the same handle as OJ.
            focused = (IntPtr)CD.ze() == OJ;
            checkState = CD.A(A, 240u, 0, 0);            // BM_GETCHECK
        }
    }
}
