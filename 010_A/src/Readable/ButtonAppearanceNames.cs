using System.Drawing;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Readable names of the push button part of a skin (ButtonAppearance, that is IE).
    /// </summary>
    internal static class ButtonAppearanceNames
    {
        extension(IE appearance)
        {
            /// <summary>Flat and popup buttons are left to the control.</summary>
            public bool AllowCustomDraw => appearance.RB;

            /// <summary>System colours of the control are swapped for the skin's.</summary>
            public bool autoHighlight => appearance.TB;

            /// <summary>The button shows its parent through it, so a move needs a repaint.</summary>
            public bool RepaintOnMove => appearance.LC;

            public void DrawBackground(QJ canvas, DJ bounds, ButtonDrawState state) => appearance.WB(canvas, bounds, (OK)state);

            public void DrawText(QJ canvas, string text, DJ bounds, FJ font, uint format, TI color, ButtonDrawState state) => appearance.NC(canvas, text, bounds, font, format, color, (OK)state);

            public uint DrawImage(QJ canvas, Image image, Rectangle imageBounds, ContentAlignment imageAlign, string text, FJ font, ContentAlignment textAlign, ref DJ textBounds, TextImageRelation relation, bool enabled) => appearance.OC(canvas, image, imageBounds, imageAlign, text, font, textAlign, ref textBounds, relation, enabled);

            public void DrawFocusRectangle(QJ canvas, string text, DJ bounds, FJ font, uint format) => appearance.PC(canvas, text, bounds, font, format);
        }
    }
}
