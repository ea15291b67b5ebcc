/*
 * Lays out a bar with an end piece at each side, a track and a thumb inside a DJ rectangle, and
 * converts between a value range and the thumb position. DD splits the bounds into the end pieces
 * and the track. QD clamps and stores the range, page size and value. Both rebuild the thumb
 * through CalculateThumb, which also fills the track pieces before and after it. RD moves the
 * thumb to a dragged position, YD turns the thumb position back into a value, and ED hit-tests a
 * point against the pieces.
 */
using System;

namespace A
{
    internal sealed class XH : MH, IF
    {
        //////////////////////////////////////////////////////////////////////
        //
        // Private variables.
        //
        //////////////////////////////////////////////////////////////////////

        private DJ[] parts;
        private DJ bounds;
        private DJ track;
        private DL cache;
        private int arrowSize;
        private int minimum;
        private int maximum;
        private int pageSize;
        private int requestedPageSize;
        private int currentValue;
        private bool enabled;
        private bool alwaysShow;

        //////////////////////////////////////////////////////////////////////

        private const int SmallSize = 6;
        private const int MinimumThumbSize = 12;

        //////////////////////////////////////////////////////////////////////
        //
        // Constructors.
        //
        //////////////////////////////////////////////////////////////////////

        public XH()
        {
            // Slot use: 0 is the end piece at A.IB, 1 the end piece at A.LB, 2 the thumb, 4 the
            // track before the thumb and 5 the track after it.
            parts = new DJ[7];
            minimum = 0;
            maximum = 100;

            arrowSize = System.Windows.Forms.SystemInformation.HorizontalScrollBarArrowWidth;
        }

        //////////////////////////////////////////////////////////////////////

        public void QD(int A, int B, int C, int D)
        {
            minimum = A;
            maximum = B;
            requestedPageSize = D;
            // Example: QD(0, 100, 95, 10) gives range 101, pageSize 10, and currentValue min(95,
            // 100 - 9) = 91. A negative D gives pageSize 0, and a D larger than the range is cut
            // to the range, while VD still returns D.
            int range = maximum - minimum + 1;
            pageSize = Math.Min(Math.Max(0, D), range);
            currentValue = Math.Max(C, minimum);
            currentValue = Math.Min(currentValue, maximum - Math.Max(pageSize - 1, 0));
            parts[2] = this.CalculateThumb();
        }

        //////////////////////////////////////////////////////////////////////

        public void RD(EJ A)
        {
            // A.N is clamped so the thumb stays between track.IB and track.LB. With the track from
            // 17 to 217 and a thumb TB of 18, N = 210 becomes 199.
            DJ thumb = parts[2];
            int left = A.N;
            if (left < track.IB)
            {
                left = track.IB;
            }
            if (left + thumb.TB > track.LB)
            {
                left = track.LB - thumb.TB;
            }
            // Both the slot and the local thumb get the new HB, since parts[4] and parts[5] are
            // built from thumb below.
            parts[2].HB = left;
            thumb.HB = left;
            parts[4] = new DJ(track.IB, track.KB, thumb.IB, track.MB);
            parts[5] = new DJ(thumb.LB, track.KB, track.LB, track.MB);
        }

		/// <summary>
		/// 获取指定位置在滚动条上的部位。
		/// </summary>
        public TG ED(EJ A)
        {
            // Tests run in order: end pieces, then thumb, then parts[4]. Any other point inside
            // bounds, including parts[5], returns TG.F, and a point outside bounds returns TG.A.
            if (this.bounds.M(A))
            {
                if (parts[0].M(A))
                {
                    return TG.B;
                }
                if (parts[1].M(A))
                {
                    return TG.C;
                }
                if (parts[2].M(A))
                {
                    return TG.D;
                }
                if (parts[4].M(A))
                {
                    return TG.E;
                }
                return TG.F;
            }
            return TG.A;
        }

        //////////////////////////////////////////////////////////////////////

        public bool JE
        {
            // JE is true when the thumb touches the track's LB end; KE below is true when it
            // touches the IB end.
            get { return parts[2].LB == track.LB; }
        }

        public bool KE
        {
            get { return parts[2].IB == track.IB; }
        }

        //////////////////////////////////////////////////////////////////////

        public SG SD
        {
            get { return SG.A; }
        }

        public int TD
        {
            get { return minimum; }
        }

        public int UD
        {
            get { return maximum; }
        }

        public int VD
        {
            get { return requestedPageSize; }
        }

        public int WD
        {
            get { return pageSize; }
        }

        public int XD
        {
            get { return currentValue; }
        }

        //////////////////////////////////////////////////////////////////////

        public int YD
        {
            // Recomputed from the current thumb on every read, so it reflects RD drags that QD has
            // not yet stored.
            get { return this.CalculateValue(); }
        }

        //////////////////////////////////////////////////////////////////////

        public DJ ZD
        {
            get { return parts[0]; }
        }

        public DJ AE
        {
            get { return parts[1]; }
        }

        public DJ BE
        {
            get { return parts[2]; }
        }

        public DJ CE
        {
            get { return track; }
        }

        public DJ DE
        {
            get { return parts[4]; }
        }

        public DJ EE
        {
            get { return parts[5]; }
        }

        //////////////////////////////////////////////////////////////////////

        public int GE
        {
            get { return arrowSize; }
            set { arrowSize = value; }
        }

        public bool HE
        {
            get { return enabled; }
            set { enabled = value; }
        }

        public bool IE
        {
            get { return alwaysShow; }
            set { alwaysShow = value; }
        }

        //////////////////////////////////////////////////////////////////////

        public DL FE
        {
            get { return cache; }
            set { cache = value; }
        }
        
        //////////////////////////////////////////////////////////////////////
        //
        // Layout.
        //
        //////////////////////////////////////////////////////////////////////

        public void DD(DJ A)
        {
            bounds = A;
            int size = arrowSize;
            // When the bounds are too short for two full end pieces, each gets half. For example,
            // arrowSize 17 and TB 20 give size 10.
            if (A.TB < size * 2)
            {
                size = A.TB / 2;
            }
            parts[0] = new DJ(A.IB, A.KB, A.IB + size, A.MB);
            parts[1] = new DJ(A.LB - size, A.KB, A.LB, A.MB);
            track = new DJ(A.IB + size, A.KB, A.LB - size, A.MB);
            parts[2] = this.CalculateThumb();
        }

        //////////////////////////////////////////////////////////////////////

        int IF.ED(EJ A)
        {
            return (int)this.ED(A);
        }

        //////////////////////////////////////////////////////////////////////

        public DJ[] FD
        {
            get { return parts; }
        }

        //////////////////////////////////////////////////////////////////////

        public DJ GD
        {
            get { return bounds; }
        }

        //////////////////////////////////////////////////////////////////////
        //
        // Private methods.
        //
        //////////////////////////////////////////////////////////////////////

        private DJ CalculateThumb()
        {
            DJ thumb = DJ.K;
            // The thumb is built only for a non-negative page, a non-empty range and a track
            // longer than MinimumThumbSize; otherwise it is DJ.K and the track is split in half.
            if (pageSize >= 0 &&
                pageSize <= maximum &&
                maximum != minimum &&
                track.TB > MinimumThumbSize)
            {
                // Thumb length is proportional to the page and is computed in long to avoid
                // overflow. Example: pageSize 10, range 0 to 100 and track TB 200 give 9 * 200 /
                // 100 = 18, then clamped to between 12 and track.TB.
                int length = (int)((long)(pageSize - 1) * track.TB / (maximum - minimum));
                if (length < MinimumThumbSize)
                {
                    length = MinimumThumbSize;
                }

                if (length > track.TB)
                {
                    length = track.TB;
                }

                int divisor = maximum - minimum - pageSize;
                // A page that exactly spans max minus min would divide by zero, so the divisor
                // becomes 1.
                if (divisor == 0)
                {
                    divisor = 1;
                }

                int offset;
                
                unchecked
                {
                    // Continuing the example with currentValue 45: (200 - 18) * 45 / (100 - 10) =
                    // 91.
                    offset = (int)(((long)(track.TB - length) * (currentValue - minimum)) / divisor);
                }

                // Keeps the thumb's end from passing track.LB by pinning it to the far end.
                if (track.IB + offset + length > track.LB)
                {
                    offset = track.TB - length;
                }

                thumb = new DJ(track.IB + offset, track.KB, track.IB + offset + length, track.MB);

                parts[4] = new DJ(track.IB, track.KB, thumb.IB, track.MB);
                parts[5] = new DJ(thumb.LB, track.KB, track.LB, track.MB);
            }
            else
            {
                // The halves keep ED and DE/EE returning usable pieces when there is no thumb.
                parts[4] = new DJ(track.IB, track.KB, track.IB + track.TB / 2, track.MB);
                parts[5] = new DJ(track.IB + track.TB / 2, track.KB, track.LB, track.MB);
            }

            return thumb;
        }

        //////////////////////////////////////////////////////////////////////

        private int CalculateValue()
        {
            DJ thumb = parts[2];
            // Inverse of CalculateThumb. With free = 200 - 18 = 182 and the thumb 91 past
            // track.IB, the value is 0 + 91 * 91 / 182 = 45; when the thumb fills the track,
            // minimum is returned.
            int free = track.TB - thumb.TB;
            if (free != 0)
            {
                unchecked
                {
                    return minimum + (int)(((long)(thumb.IB - track.IB) * (long)(maximum - minimum - pageSize + 1)) / free);
                }
            }
            return minimum;
        }

        //////////////////////////////////////////////////////////////////////

        public bool NE
        {
            // The bar counts as visible when enabled and either forced to show or with minimum
            // and maximum not both zero.
            get { return enabled && (alwaysShow || (minimum != 0 || maximum != 0)); }
        }
    }
}
