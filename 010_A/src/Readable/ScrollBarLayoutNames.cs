/*
 * Gives MN's vertical scroll bar layout readable names. The getters read the range, value, page,
 * thumb position and the bounds of the arrows, thumb and shaft halves. The update methods pass new
 * area and metrics to MN. DiscoverHit turns MN's hit code into a ScrollBarHitArea by numeric
 * value.
 */
namespace A
{
    /// <summary>
    /// Readable names of the vertical scroll bar layout (ScrollBarLayout, that is MN).
    /// </summary>
    internal static class ScrollBarLayoutNames
    {
        extension(MN layout)
        {
            public int Minimum => layout.TD;
            public int Maximum => layout.UD;
            public int Value => layout.XD;
            public int LargeChange => layout.VD;
            public int ThumbPosition => layout.YD;

            /// <summary>The smallest thumb.</summary>
            public int EntityData
            {
                // Set-only: it writes MN's smallest thumb size and cannot be read back through
                // this name.
                set => layout.GE = value;
            }

            public DJ UpArrowBounds => layout.ZD;
            public DJ DownArrowBounds => layout.AE;
            public DJ ThumbBounds => layout.BE;
            public DJ ShaftBounds => layout.CE;
            public DJ UpperShaftBounds => layout.DE;
            public DJ LowerShaftBounds => layout.EE;

            public void UpdateClientArea(DJ area) => layout.DD(area);
            // The arguments are in the same order the getters read them back: minimum (TD),
            // maximum (UD), value (XD), page (VD).
            public void UpdateScrollBarMetrics(int minimum, int maximum, int value, int largeChange) => layout.QD(minimum, maximum, value, largeChange);
            public void ComputeThumbMovement(EJ point) => layout.RD(point);
            // The cast keeps the number as it is, so ED's codes must line up with the enum. Zero
            // is None.
            public ScrollBarHitArea DiscoverHit(EJ point) => (ScrollBarHitArea)layout.ED(point);
        }
    }
}
