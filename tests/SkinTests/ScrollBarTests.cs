using A;
using AquaControlLibrary;
using Xunit;

namespace SkinTests
{
    /// <summary>
    /// When a skinned scroll bar is shown (NE): the horizontal bar (XH) and the vertical one (MN),
    /// enabled (HE) and not forced to show.
    /// </summary>
    public class ScrollBarTests
    {
        [Fact]
        public void AnEnabledBarShowsUnlessItsRangeIsEmpty()
        {
            XH horizontal = new XH { HE = true };
            MN vertical = new MN { HE = true };
            horizontal.QD(0, 100, 0, 10);
            vertical.QD(0, 100, 0, 10);
            Assert.True(horizontal.NE);
            Assert.True(vertical.NE);

            horizontal.QD(0, 0, 0, 0);
            vertical.QD(0, 0, 0, 0);
            Assert.False(horizontal.NE);
            Assert.False(vertical.NE);
        }
    }
}
