using System.Drawing;

namespace A
{
    /// <summary>
    /// Readable names shared by every part of a skin (D): the canvas (CreateGraphics) and the
    /// colours (IColorProvider, DialogAppearance).
    /// </summary>
    internal static class SkinPartNames
    {
        extension(D part)
        {
            public QJ CreateGraphics(Size size) => part.IB(size);

            public TI GetSystemColor(KnownColor color) => part.JB(color);

            public GJ GetExtendedColor(KnownColor color) => part.KB(color);

            /// <summary>A dialog's face colour.</summary>
            public TI Background => part.JB(CH.P);

            public TI BackColor => part.JB(CH.P);

            /// <summary>A dialog's text colour.</summary>
            public TI ForeColor => part.JB(CH.S);
        }
    }
}
