namespace A
{
    /// <summary>
    /// Readable names of the tree view part of a skin (TreeViewStyle, that is PE).
    /// </summary>
    internal static class TreeViewStyleNames
    {
        extension(PE style)
        {
            /// <summary>A tree view with a client edge gets the skin's sunken frame.</summary>
            public NcStateStyle ClientEdgeStyle => NcStateStyle.Sunken;

            public void DrawClientEdge(QJ canvas, DJ bounds, FrameState state) => style.VB(canvas, bounds, (SK)state);
        }
    }
}
