namespace A
{
	///<summary>

	/// LH - Layout calculator for a control's border, child area and scrollbars.

	///</summary>
	internal sealed class LH : KH, IF
	{
		private XH	m_oHorizontal;
		private MN	m_oVertical;
		private DJ	m_oBounds;
		private DJ	m_oChild;
		private DJ	m_oSizeBox;
		/// <summary>
		/// Border width in pixels, applied to all four sides.
		/// </summary>
		int m_nBorder = 0;
		private int m_nVerticalWidth;
		private int m_nHorizontalHeight;



		// *******************************************************************

		// Constructor

		// *******************************************************************



		public				LH		()

		{

			// Create a descriptor for the vertical scrollbar.

			// Create a descriptor for the horizontal scrollbar.



			m_oVertical = new MN();

			m_oHorizontal = new XH();



			// Initialize the margins to screen defaults.



			this.m_nBorder = System.Windows.Forms.SystemInformation.Border3DSize.Width;

			// Starts from the system scrollbar sizes. Setting MD or ND later also pushes the value
			// to the scrollbar descriptor.
			this.m_nVerticalWidth = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;

			this.m_nHorizontalHeight = System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight;

		}






		///<summary>

		/// Vertical scrollbar descriptor.

		///</summary>
		public			MN				JD

        {

            get

            {

                return m_oVertical;

            }

        }






		///<summary>

		/// Horizontal scrollbar descriptor.

		///</summary>
		public			XH				HD

        {

            get

            {

                return this.m_oHorizontal;

            }

        }






		///<summary>

		/// Child area: the bounds without the border and the scrollbars.

		///</summary>
		public			DJ				LD {
			get {
				return m_oChild;
			}
		}






        /// <summary>
        /// Left and top come from the child's position. Right and bottom are the gaps between the
        /// outer and child far edges, so the margins include scrollbar space.
        /// </summary>
        public TelsaNex.Drawing.Margins ID
        {
            get
            {
                return new TelsaNex.Drawing.Margins(
                    this.m_oChild.IB,
                    this.m_oChild.KB,
                    this.m_oBounds.LB - this.m_oChild.LB,
                    this.m_oBounds.MB - this.m_oChild.MB
                );

            }
        }



		///<summary>

		/// Corner between the two scrollbars, empty unless both are shown.

		///</summary>
		public			DJ				KD {
			get {
				return m_oSizeBox;
			}
		}






		///<summary>

		/// Width of the vertical scrollbar.

		///</summary>
		public			int				MD
        {
            get
            {
                return m_nVerticalWidth;
            }
            set
            {
                m_nVerticalWidth = value;
                // Keeps the descriptor's size in step with the width used for layout. Setting
                // m_nVerticalWidth alone would leave the two out of sync.
                m_oVertical.GE = value;

            }
        }






		///<summary>

		/// Height of the horizontal scrollbar.

		///</summary>
		public			int				ND
        {
            get
            {
                return this.m_nHorizontalHeight;
            }
            set
            {
                this.m_nHorizontalHeight = value;

                this.m_oHorizontal.GE = value;

            }
        }






		///<summary>

		/// Width of the border.

		///</summary>
		public			int				OD
        {
            get
            {
                return m_nBorder;
            }
            set
            {
                m_nBorder = value;
            }
        }










		///<summary>

		/// Calculates the layout for the given outer bounds.

		///</summary>
		public void				DD(DJ bounds)

		{

			DJ inner = bounds;



			// Deflate the bounds by the border width to get the child area.



			inner.P(-m_nBorder, -m_nBorder);

			// Stored before the scrollbars are subtracted. The scrollbar rectangles below are cut
			// from inner, not from m_oChild.
			m_oBounds = bounds;

			m_oChild = inner;



			// Assume no scrollbars by default.



			m_oSizeBox = DJ.K;



			// The size box is non-empty only when both bars are visible. Otherwise it stays empty,
			// which hit testing and painting rely on.
			if (m_oVertical.HE && this.m_oHorizontal.HE)

			{

				// Corner between both scrollbars.



				m_oSizeBox = new DJ( inner.LB - this.m_nVerticalWidth, inner.MB - this.m_nHorizontalHeight, inner.LB, inner.MB ); 

			}



			if (m_oVertical.HE)

			{

				// Calculate the area of the vertical scrollbar.



				DJ			vertical	=	new DJ (inner.LB - this.m_nVerticalWidth, 

											inner.KB, 

											inner.LB, 

											inner.MB );



				if (this.m_oHorizontal.HE)

				{

					// Shortens the vertical bar so it stops above the size box instead of
					// overlapping the horizontal bar.
					vertical.UB -= this.m_nHorizontalHeight; // Make room for the horizontal scrollbar.

				}



				m_oVertical.DD( vertical );

				// Subtracted from the child's width only after the bar's rectangle is built from
				// the unshrunk inner area.
				m_oChild.TB -= this.m_nVerticalWidth;  // Remove the width of the scrollbar from the child area.
			}



			if (this.m_oHorizontal.HE)

			{

				// Calculate the area of the horizontal scrollbar.



				DJ			horizontal	=	new DJ (inner.IB, 

											inner.MB - this.m_nHorizontalHeight, 

											inner.LB, 

											inner.MB );



				if (m_oVertical.HE)

				{

					horizontal.TB -= this.m_nVerticalWidth; // Make room for the vertical scrollbar.

				}



				this.m_oHorizontal.DD( horizontal );

				m_oChild.UB -= this.m_nHorizontalHeight;  // Remove the height of the scrollbar from the child area.

			}

		}






		/// <summary>
		/// Returns a Win32 hit-test code. Order matters: the client test runs first, so a point
		/// inside the child area never counts as border or scrollbar.
		/// </summary>
		int IF.ED			(EJ point)

		{

			// Client area (HTCLIENT).



			if (m_oChild.M( point ))

			{

				return 1;

			}



			// Border (HTBORDER).

			

			if (m_nBorder > 0)

			{

				// Compared against the width and height of m_oBounds, not its edges. The point
				// must be relative to the bounds' origin.
				bool		left	=	point.N < m_nBorder;

				bool		top	=	point.O < m_nBorder;

				bool		right	=	point.N > m_oBounds.TB - m_nBorder;

				bool		bottom	=	point.O > m_oBounds.UB - m_nBorder;



				if (left || top || right || bottom)

				{

					return 18;

				}

			}



			// Vertical scrollbar (HTVSCROLL).



			if (m_oVertical.HE)

			{

				DJ			verticalArea	=	m_oVertical.GD;



				if (verticalArea.M( point ))

				{

					return 7;

				}

			}



			// Horizontal scrollbar (HTHSCROLL).



			if (this.m_oHorizontal.HE)

			{

				if (this.m_oHorizontal.GD.M( point ))

				{

					return 6;

				}

			}



			// Zero for a point in none of the regions, for example inside the size box.
			return 0;

		}






		///<summary>

		/// Bounds, child area and scrollbar corner, in that order.

		///</summary>
		public			DJ[]			FD
        {
            get
            {
                // A new array is built on each read. Changing it does not alter the layout.
                DJ[]		areas	=	new DJ[3];



                areas[0] = m_oBounds;

                areas[1] = m_oChild;

                areas[2] = m_oSizeBox;



                return areas;

            }
        }






		///<summary>

		/// Outer bounds of the control.

		///</summary>
		public			DJ				GD
        {
            get
            {

                return m_oBounds;

            }
        }
	}
}
