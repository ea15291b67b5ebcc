/*
 * Gives OD's tool bar drawing members readable names. Background and part states reach OD as casts
 * by value to ML. Button states go through ToButtonState, because NL's looks are not in
 * ButtonDrawState's order. Parts are cast to CK by value.
 */
using System.Drawing;
using TelsaNex.Drawing;

namespace A
{
    /// <summary>
    /// Readable names of the tool bar part of a skin (ToolBarStyle, that is OD).
    /// </summary>
    internal static class ToolBarStyleNames
    {
        extension(OD style)
        {
            public QJ CreateBuffer(Size size) => style.IB(size);

            public GJ BackgroundBrush => style.AC;

            public TI ImageBackColor => style.YB;

            public void DrawBackground(QJ canvas, DJ bounds, BackgroundState state) => style.KC(canvas, bounds, (ML)state);

            public void DrawPart(QJ canvas, DJ bounds, ToolBarPart part, BackgroundState state) => style.AD(canvas, bounds, (CK)part, (ML)state);

            // Casting here would give the wrong look: ButtonDrawState has Default at 4, which NL
            // lacks.
            public void DrawButton(QJ canvas, DJ bounds, ToolBarPart part, ButtonDrawState state) => style.WB(canvas, bounds, (CK)part, ToButtonState(state));

            public void DrawText(QJ canvas, string text, DJ bounds, ToolBarPart part, FJ font, uint format, ButtonDrawState state) => style.NC(canvas, text, bounds, (CK)part, font, format, ToButtonState(state));

            // Each part is looked up by its CK value, so Separator (4) asks OD for the separator's
            // margins.
            public Margins GetContentMargins(ToolBarPart part) => style.BD((CK)part);
        }

        /// <summary>A tool bar button's look (NL: normal, hot, pressed, disabled, checked, checked and hot).</summary>
        private static NL ToButtonState(ButtonDrawState state)
        {
            // For example, Checked (5) gives NL.E and CheckedHot (6) gives NL.F. Normal and
            // Default (4) have no case of their own and both fall to NL.A.
            switch (state)
            {
            case ButtonDrawState.Hot:
                return NL.B;
            case ButtonDrawState.Pressed:
                return NL.C;
            case ButtonDrawState.Disabled:
                return NL.D;
            case ButtonDrawState.Checked:
                return NL.E;
            case ButtonDrawState.CheckedHot:
                return NL.F;
            default:
                return NL.A;
            }
        }
    }
}
