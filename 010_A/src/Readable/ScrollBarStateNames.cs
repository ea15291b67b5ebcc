namespace A
{
    /// <summary>
    /// Readable names of a scroll bar's state in a frame layout (ScrollBarState, that is MH).
    /// </summary>
    internal static class ScrollBarStateNames
    {
        extension(MH state)
        {
            public ScrollBarKind Kind => (ScrollBarKind)state.SD;

            public int Page => state.VD;

            /// <summary>The number of positions, minimum to maximum inclusive.</summary>
            public int Range => state.UD - state.TD + 1;

            public bool Visible
            {
                get => state.HE;
                set => state.HE = value;
            }
        }
    }
}
