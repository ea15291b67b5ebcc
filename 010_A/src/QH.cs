using System;





namespace A

{

	///<summary>

	/// QH - Subclass of a native list view window.

	///</summary>

	///<remarks>

	/// Applies the skin's colours to the list view and paints its edge.

	///</remarks>

	internal sealed class QH: DD, S

	{

        /// <summary>
        /// Win32 style bits and list-view messages used to read the frame type and set the colours.
        /// </summary>
        private const int GWL_STYLE = -16;

        private const int GWL_EXSTYLE = -20;

        private const int WS_BORDER = 0x00800000;

        private const int WS_EX_CLIENTEDGE = 0x00000200;

        private const int WS_EX_STATICEDGE = 0x00020000;

        private const uint WM_SYSCOLORCHANGE = 21;

        private const uint LVM_SETBKCOLOR = 0x1001;

        private const uint LVM_SETTEXTCOLOR = 0x1024;

        private const uint LVM_SETTEXTBKCOLOR = 0x1026;

        private OE m_oSkin;

        private int m_nStyle;

        private int m_nExStyle;





		public			QH	( IntPtr  handle ) : base( handle, new LH() )

		{

		}




		protected override void QJ(ref a.N m)

		{

			switch (m.ac)

			{

				case 37888:

					this.IM( ref m );

					break;



				default:

					base.QJ( ref m );

					break;

			}

		}




		private void IM (ref a.N m)

		{

			m.D = new IntPtr( 0x1000000 );

		}





		/// <summary>

		/// GJ

		/// </summary>

		/// <value></value>



		public override object		GJ

        {

            get

            {

                return this.m_oSkin;

            }

            set

            {

			this.m_oSkin = (OE) value;



			    base.GJ = value;

            }

		}

		



		void S.BK() {BK();}





		/// <summary>
		/// Intentionally does nothing for this window.
		/// </summary>
		void S.CK() {}





		///<summary>

		/// RJ

		///</summary>



		protected override void RJ(bool disposing)

		{

			if (disposing && !this.KJ)

			{

				// Clean up managed objects.



				this.m_oSkin = null;

			}



			base.RJ (disposing);

		}

		

		

		

		///<summary>

		/// UJ

		///</summary>

		///<remarks>

		/// Reads the window styles, applies the skin colours and refreshes

		/// the frame.

		///</remarks>



		protected override void UJ(IntPtr handle)

		{

			base.UJ (handle);



			// Get the GWL_STYLE and GWL_EXSTYLE values of the window.



			m_nStyle = J.D( handle, GWL_STYLE );



			// The styles are read once, here. UK and SK depend on these cached values, so later
			// style changes are not picked up.
			m_nExStyle = J.D( handle, GWL_EXSTYLE );



			BK();



			// Sends WM_SYSCOLORCHANGE so the list view picks up the colours just set.
			CD.B( handle, WM_SYSCOLORCHANGE, 0, 0u );



			YJ ();

		}

		

		

		

		///<summary>

		/// BK

		///</summary>

		///<remarks>

		/// Sets the list view's background, text and text background colours

		/// from the skin.

		///</remarks>



		private void BK ()

		{

			// Sends the colours only while NJ is true.
			if (this.NJ)

			{

				CD.A( OJ, LVM_SETBKCOLOR, 0, m_oSkin.YB.Z );



				CD.A( OJ, LVM_SETTEXTCOLOR, 0,

					 m_oSkin.XB.Z );



				CD.A( OJ, LVM_SETTEXTBKCOLOR, 0,

					 m_oSkin.YB.Z );

			}

		}

		

		

		

		///<summary>

		/// UK

		///</summary>

		///<remarks>

		/// Sets the border width: the skin's width for a client or static

		/// edge, one pixel for a plain border, otherwise none.

		///</remarks>



		protected override void UK(KH layout)

		{

			base.UK (layout);



			// A client or static edge takes priority over WS_BORDER when both are set.
			if ((m_nExStyle & (WS_EX_CLIENTEDGE | WS_EX_STATICEDGE)) != 0)

			{

				layout.OD = m_oSkin.CC;

			}

			else if ((m_nStyle & WS_BORDER) != 0)

			{

				layout.OD = 1;

			}

			else

			{

				layout.OD = 0;

			}

		}





		/// <summary>

		/// SK

		/// </summary>

		/// <param name="canvas"></param>

		/// <param name="bounds"></param>

		/// <param name="dc"></param>



		protected override void	SK	(	QJ				canvas,

										DJ				bounds,

										IntPtr			dc )

		{

            // Paint the edge or the plain border.



			if ((m_nExStyle & (WS_EX_CLIENTEDGE | WS_EX_STATICEDGE)) != 0)
			{

				m_oSkin.VB( canvas, bounds, global::A.XK.A );

			}
            else if ((m_nStyle & WS_BORDER) != 0)
			{

				// A plain WS_BORDER gets a one-pixel frame, matching the width of 1 set in UK.
				canvas.JB( bounds, TI.O );
			}



			base.SK( canvas, bounds, dc );

		}

	}

}
