namespace A
{
    /// <summary>
    /// Readable names of the scroll bar part of a skin (VScrollBarAppearance, that is TE).
    /// </summary>
    internal static class ScrollBarAppearanceNames
    {
        extension(TE appearance)
        {
            /// <summary>The smallest thumb the skin draws.</summary>
            public int Data => appearance.JD;

            public void DrawEntity(QJ canvas, DJ bounds, ScrollBarParts part, ElementState state) => appearance.ID(canvas, bounds, (ZJ)part, (DL)state);

            public void DrawFocusRectangle(QJ canvas, DJ bounds) => appearance.PC(canvas, bounds);
        }
    }
}
