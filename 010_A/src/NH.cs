using System;



using System.Drawing;



using System.Windows.Forms;



namespace A

{



	///<summary>

	/// Skins a control made of two button parts that track hover and

	/// pressed states.

	///</summary>

	internal sealed class NH: L

	{

        /// <summary>
        /// Win32 message and flag values used by this subclass.
        /// </summary>
        private const int WM_SIZE = 5;
        private const int WM_PAINT = 15;
        private const int WM_ERASEBKGND = 20;
        private const int WM_MOUSEMOVE = 512;
        private const int WM_LBUTTONDOWN = 513;
        private const int WM_LBUTTONUP = 514;
        private const int WM_LBUTTONDBLCLK = 515;
        private const int WM_MOUSELEAVE = 675;
        private const int WM_PRINTCLIENT = 792;
        private const int MK_LBUTTON = 1;
        private const uint TME_LEAVE = 2;

        private Control m_oBase;
        private TJ m_oTeardrop;
        private E m_oSkin;
        private WG m_eZone;
        private LG m_eButtonState;
        private bool m_bActive;

		

		

		

		/// <summary>

		/// Constructor

		/// </summary>

		/// <param name="control">Control to receive effects</param>



		public				NH			(	Control		control ) : base( control )

		{

            m_oBase = control;



            if (m_oBase.Parent != null && m_oBase.Tag == null)

            {

                // The control takes over its parent's Tag when it has a parent at construction
                // time and no Tag of its own.
                m_oBase.Tag = m_oBase.Parent.Tag;

            }



		// Initialize the structure.

            m_oTeardrop = new TJ(QG.A);

		}



		/////-------------------------------------------------------------------



		///<summary>

		/// QJ

		///</summary>

		///<remarks>

		/// Dispatches the window messages this control handles. In lazy mode

		/// mouse messages go straight to the base class.

		///</remarks>



		protected override void	QJ	(	ref Message		m )

		{

			// In lazy mode the mouse messages skip hover and pressed tracking entirely. Paint,
			// erase and size messages are still skinned.
			if (MJ)

			{

				switch (m.Msg)

				{

					case WM_MOUSEMOVE:

					case WM_LBUTTONDOWN:

					case WM_LBUTTONUP:

					case WM_LBUTTONDBLCLK:

					case WM_MOUSELEAVE:

						base.QJ( ref m );



						return;

				}

			}



			switch (m.Msg)

			{

				case WM_PAINT:

					this.UM( ref m );

					break;



				case WM_PRINTCLIENT:

					this.NN( ref m );

					break;



				case WM_ERASEBKGND:

					this.HM( ref m );

					break;



				case WM_SIZE:

					this.IN( ref m );

					break;



				case WM_MOUSEMOVE:

					this.XM( ref m );

					break;



				case WM_MOUSELEAVE:

					this.YM( ref m );

					break;



				case WM_LBUTTONUP:

					this.KN( ref m );

					break;



				case WM_LBUTTONDOWN:

					this.JN( ref m );

					break;



				// A double-click counts as another press. Without this, the second click would not
				// show the pressed state.
				case WM_LBUTTONDBLCLK:

					this.JN( ref m );

					break;



				default:

					base.QJ( ref m );

					break;

			}

		}






		/// <summary>

		/// UM

		/// </summary>

		/// <param name="m"></param>



		private void			UM	(	ref Message		m )

		{

			// Begin painting and get the invalid region.



			CD.KC		paint;

			// BeginPaint and EndPaint must stay paired even when the clip is empty, or the window
			// stays invalid and keeps receiving WM_PAINT.
			IntPtr				dc	=	CD.A( m.HWnd, out paint );

			DJ			clip	=	global::A.J.M( paint.fr );



			if (clip.J)

			{

				DJ			bounds	=	global::A.J.Y( m.HWnd );

				QJ			canvas	=	m_oSkin.IB( bounds.SB );



				// The whole window is laid out, but painting and copying are limited to the
				// invalid rectangle.
				canvas.BB( clip );

				this.QN( canvas, bounds, clip );

				canvas.XB( dc, clip );

			}



			CD.yq( m.HWnd, ref paint );



			m.Result = IntPtr.Zero;

		}






		/// <summary>

		/// NN

		/// </summary>

		/// <param name="m"></param>



		private void			NN	(	ref Message		m )

		{

			// Paint into the device context passed in wParam, if any.



			IntPtr		dc	=	m.WParam;



			if (dc != IntPtr.Zero)

			{

				// Renders the full bounds into the caller's DC. A zero wParam means there is
				// nothing to print into.
				UM( dc );

			}



			m.Result = IntPtr.Zero;

		}






		/// <summary>

		/// UM

		/// </summary>

		/// <param name="dc"></param>



		private void			UM	(	IntPtr		dc )

		{

			DJ			bounds	=	global::A.J.Y( OJ );

			QJ			canvas	=	m_oSkin.IB( bounds.SB );



			this.QN( canvas, bounds, bounds );

			canvas.XB( dc, bounds );

		}






		/// <summary>

		/// HM

		/// </summary>

		/// <param name="m"></param>



		private void			HM	(	ref Message		m )

		{

			// A non-zero result tells Windows the background is already erased. That prevents a
			// flash, since WM_PAINT covers the whole area.
			m.Result = new IntPtr( 1 );

		}






		/// <summary>

		/// IN

		/// </summary>

		/// <param name="m"></param>



		private void			IN	(	ref Message		m )

		{

			// Lets the base class handle the resize first, then rebuilds both button parts from
			// the new client size packed in lParam.
			base.QJ( ref m );



			Size			size	=	global::A.EJ.D( global::A.J.H( m.LParam ) );



            // Recalculate the button parts for the new size.



			m_oTeardrop.DD( new DJ( size ) );

		}






		/// <summary>

		/// XM

		/// </summary>

		/// <param name="m"></param>



		private void			XM	(	ref Message		m )

		{

			base.QJ( ref m );



            // The first mouse move after a leave turns the hover flag on.
            if (m_eButtonState == 0)

			{

                m_eButtonState = LG.B;

			}



			if (!m_bActive)

			{

                // Asks for one WM_MOUSELEAVE. The flag prevents a new request on every move until
                // YM clears it.
                VL(TME_LEAVE);



                m_bActive = true;

			}



			// Zone changes are ignored while the left button is held, so a press stays on the part
			// where it started.
			if ((global::A.J.p( m.WParam ) & MK_LBUTTON) == 0)

			{

				EJ			point	=	global::A.J.H( m.LParam );

				WG			zone	=	m_oTeardrop.ED( point );



				if (zone != m_eZone)

				{

					// Repaints the old part in its normal state before highlighting the new one.
					// Zone 0 means no part was hot.
					if (m_eZone != 0)

					{

                        NQ(m_eZone, global::A.UL.A);
					}



                    m_eZone = zone;



                    NQ(m_eZone, global::A.UL.B);
				}

			}

		}






		/// <summary>

		/// JN

		/// </summary>

		/// <param name="m"></param>



		private void			JN	(	ref Message		m )

		{

            // Adds the pressed flag and keeps the hover flag, so KN can clear only the pressed
            // bit.
            m_eButtonState |= LG.C;



			base.QJ( ref m );

		}






		/// <summary>

		/// KN

		/// </summary>

		/// <param name="m"></param>



		private void			KN	(	ref Message		m )

		{

			// Remove the down state.



			m_eButtonState &= ~ LG.C;



			base.QJ( ref m );

		}






		/// <summary>

		/// YM

		/// </summary>

		/// <param name="m"></param>



		private void			YM	(	ref Message		m )

		{

            // Clears all state so the next move re-arms leave tracking and hover.
            m_eButtonState = LG.A;



            m_bActive = false;



            // Repaints the last hot part as normal. When the zone is already none, NQ copies an
            // empty part.
            NQ(m_eZone, global::A.UL.A);



            m_eZone = WG.A;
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

			// The cast throws InvalidCastException unless the value is an E. The base value is set
			// only after a successful cast.
			this.m_oSkin = (E) value;



			    base.GJ = value;

            }

		}






		/// <summary>

		/// RJ

		/// </summary>

		/// <param name="disposing"></param>



		protected override void	RJ	(	bool			disposing )

		{

			// KJ guards against running the managed cleanup twice.
			if (disposing && !this.KJ)

			{

				// Clean up managed objects.



                m_oTeardrop = null;
				this.m_oSkin = null;

				m_oBase = null;

			}



			base.RJ( disposing );

		}





		/// <summary>

		/// QN

		/// </summary>

		/// <param name="canvas"></param>

		/// <param name="bounds"></param>

		/// <param name="clip"></param>



		private void			QN	(	QJ				canvas,

										DJ				bounds,

										DJ				clip )

		{

			// A disabled control draws both parts in state D on the BC fill colour. The hover and
			// pressed state is ignored.
			if (!m_oBase.Enabled)

			{

                canvas.NB(m_oTeardrop.IG, m_oSkin.BC);

                canvas.NB(m_oTeardrop.JG, m_oSkin.BC);

                this.m_oSkin.WB(canvas, m_oTeardrop.IG, JK.A, global::A.UL.D);

                this.m_oSkin.WB(canvas, m_oTeardrop.JG, JK.B, global::A.UL.D);
			}

			else

			{

				UL				eState1;



                // Pressed wins over hover. The resulting state is applied only to the part under
                // the mouse, and the other part gets state 0.
                if ((m_eButtonState & LG.C) != 0)
				{

					eState1 = global::A.UL.C;
				}

                else if ((m_eButtonState & LG.B) != 0)
				{

					eState1 = global::A.UL.B;
				}

				else

				{

					eState1 = global::A.UL.A;
				}



                canvas.NB(m_oTeardrop.IG, m_oSkin.AC);

                canvas.NB(m_oTeardrop.JG, m_oSkin.AC);



                this.m_oSkin.WB(canvas, m_oTeardrop.IG, JK.A, m_eZone == WG.B ? eState1 : 0);

                this.m_oSkin.WB(canvas, m_oTeardrop.JG, JK.B, m_eZone == WG.C ? eState1 : 0);
			}

		}






		/// <summary>

		/// UJ

		/// </summary>

		/// <param name="handle">Window handle of control</param>



		protected override void	UJ	(	IntPtr			handle )

		{

			base.UJ( handle );



			// Calculate the button parts.



			m_oTeardrop.DD( global::A.DJ.H( m_oBase.ClientRectangle ) );



			YJ();

		}
        
		



		

		/// <summary>

		/// VJ

		/// </summary>

		/// <param name="handle"></param>



		protected override void	VJ	(	IntPtr			handle )

		{

			base.VJ( handle );

			YJ();



		}

		

		

		

		/// <summary>

		/// NQ

		/// </summary>

		/// <param name="zone"></param>

		/// <param name="state"></param>



		private void			NQ	(	WG				zone,

										UL				state )

		{

			// Get the device context of the control.



			IntPtr		dc	=	CD.F( m_oBase.Handle );



			// Draws a single part straight to the window DC, outside WM_PAINT, for immediate hover
			// feedback.
			QJ			canvas	=	this.m_oSkin.IB( m_oBase.ClientRectangle.Size );

			DJ			part	=	global::A.DJ.K;



            if (zone == WG.B)
			{

                part = m_oTeardrop.IG;
				this.m_oSkin.WB( canvas, part, JK.A, state );
			}

			else if (zone == WG.C)
			{

                part = m_oTeardrop.JG;
				this.m_oSkin.WB( canvas, part, JK.B, state );
			}



			// When the zone is neither part, part stays empty and nothing is copied. The DC is
			// still released below.
			canvas.XB( dc, part );



			// Release device context.



			CD.F( m_oBase.Handle, dc );

		}

	}

}
