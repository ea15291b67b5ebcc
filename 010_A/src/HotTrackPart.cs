/*
 * Splits a rectangle into two halves along one of two axes, chosen by the orientation given at
 * construction, and reports which half holds a point. DD stores the rectangle and computes both
 * halves, and ED tests against them, so DD must run before ED or FD give meaningful results.
 */
using System.Windows.Forms;

namespace A
{
    #region HotTrackPart
    /// <summary>
    /// Splits its bounds into two halves and reports which half a point is in
    /// </summary>
    internal sealed class HotTrackPart : IF
    {
        private DJ bounds;
        private DJ firstHalf;
        private DJ secondHalf;
        private QG orientation;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="orientation"></param>
        public HotTrackPart(QG orientation)
        {
            this.orientation = orientation;
        }

        public void DD(DJ rect)
        {
            this.bounds = rect;
            // With QG.A the split falls at KB + UB/2 and firstHalf spans from KB to it; otherwise
            // it falls at IB + TB/2 and firstHalf spans from it to LB. Example: IB 0 and TB 11
            // split at 5.
            if (this.orientation == QG.A)
            {
                firstHalf = new DJ(rect.IB, rect.KB, rect.LB, rect.KB + rect.UB / 2);
                secondHalf = new DJ(rect.IB, rect.KB + rect.UB / 2, rect.LB, rect.MB);
            }
            else
            {
                firstHalf = new DJ(rect.IB + (rect.TB / 2), rect.KB, rect.LB, rect.MB);
                secondHalf = new DJ(rect.IB, rect.KB, rect.IB + (rect.TB / 2), rect.MB);
            }
        }
        int IF.ED(EJ point)
        {
            return (int)ED(point);
        }

        public WG ED(EJ point)
        {
            // firstHalf is tested first, so a point both halves contain gives WG.B, and a point in
            // neither gives WG.A.
            if (firstHalf.M(point))
            {
                return WG.B;
            }
            if (secondHalf.M(point))
            {
                return WG.C;
            }
            return WG.A;
        }

        public DJ[] FD
        {
            get
            {
                DJ[] Rectangles = new DJ[2];
                Rectangles[0] = firstHalf;
                Rectangles[1] = secondHalf;
                return Rectangles;
            }
        }

        public DJ GD
        {
            get { return this.bounds; }
        }

        public DJ IG
        {
            get { return firstHalf; }
        }

        public DJ JG
        {
            get { return secondHalf; }
        }

        public QG KG
        {
            get { return orientation; }
        }

    }
    #endregion
}
