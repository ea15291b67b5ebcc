using System;



using System.Drawing;



using System.Windows.Forms;





namespace A

{



	///<summary>

	/// Skins a PictureBox: paints its background, background image,

	/// image and border.

	///</summary>



	internal sealed class OH: NB, R

	{

        /// <summary>
        /// Win32 message numbers handled here.
        /// </summary>
        private const int WM_MOVE = 3;
        private const int WM_PAINT = 15;
        private const int WM_ERASEBKGND = 20;
        private const int WM_PRINTCLIENT = 792;

        private PictureBox m_oPictureBox;
        private Control m_oParent;
        private SE m_oSkin;
		



		/// <summary>

		/// Constructor

		/// </summary>

		/// <param name="pictureBox"></param>



		public				OH			(	PictureBox		pictureBox ) : base( pictureBox, new LH() )

		{

            m_oPictureBox = pictureBox;
		}



		/////-------------------------------------------------------------------

		///<summary>

		/// QJ

		///</summary>

		///<remarks>

		/// Dispatches the window messages this control handles.

		///</remarks>



		protected override void	QJ	(	ref Message		m )

		{

			switch (m.Msg)

			{

				case WM_PAINT:

					this.UM( ref m );

					break;



				case WM_MOVE:

					this.PN( ref m );

					break;



				case WM_ERASEBKGND:

					this.HM( ref m );

					break;



				case WM_PRINTCLIENT:

					this.NN( ref m );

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

			// A non-zero wParam carries a DC to paint into, and then BeginPaint is skipped.
			if (m.WParam != IntPtr.Zero)

			{

				this.UM( m.WParam );

			}

			else

			{

				if (this.FM)

				{

					this.PL( ref m );

				}



				// Begin painting and get the invalid region.



				CD.KC		paint;

				IntPtr				dc	=	CD.A( m.HWnd, out paint );

				DJ			clip	=	global::A.J.M( paint.fr );



				if (clip.J)

				{

					DJ			bounds	=	global::A.J.Y( m.HWnd );

					QJ			canvas	=	this.m_oSkin.IB( bounds.SB );



					// Prepare the canvas for the paint operation.



					canvas.BB( clip );

					this.QN( canvas, bounds, clip );



					// Copy the painted region onto the screen.



					canvas.XB( dc, clip );

				}



				// End painting.



				CD.yq( m.HWnd, ref paint );



				// Pass the painted region on, if a handler is attached.



				if (this.CM != null)

				{

					// Receives the clip, which may be empty when nothing was invalid.
					this.CM.G( clip );

				}

			}



			// Tell Windows we handled the message.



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

			QJ			canvas	=	this.m_oSkin.IB( bounds.SB );



			this.QN( canvas, bounds, bounds );

			canvas.XB( dc, bounds );

		}






		/// <summary>

		/// HM

		/// </summary>

		/// <param name="m"></param>



		private void			HM	(	ref Message		m )

		{

			m.Result = new IntPtr( 1 );

		}






		/// <summary>

		/// PN

		/// </summary>

		/// <param name="m"></param>



		private void			PN	(	ref Message		m )

		{

			base.QJ( ref m );



			// Without a border the background comes from the parent, so a move exposes different
			// parent pixels and needs a repaint.
			if (m_oPictureBox.BorderStyle == BorderStyle.None)

			{

				YJ();

			}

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

			this.m_oSkin = (SE) value;



			    base.GJ = value;

            }

		}
        
		

		

		

		/// <summary>

		/// Control whose background is painted behind the picture box.

		/// </summary>



        Control R.AK

        {

            get

            {

                return m_oParent;

            }

            set

            {

                m_oParent = value;

            }

        }






		/// <summary>

		/// RJ

		/// </summary>

		/// <param name="disposing"></param>



		protected override void	RJ	(	bool			disposing )

		{

			if (disposing && !this.KJ)

			{

				// Clean up managed objects.



                m_oPictureBox = null;
				this.m_oSkin = null;

				m_oParent = null;

			}



			base.RJ( disposing );

		}









		/// <summary>
		/// Maps the size mode to the image rectangle inside area. Every mode except StretchImage
		/// and the default reads Image, so a null image throws there. QN calls this only when Image
		/// is set.
		/// </summary>
		private DJ			BM	(	DJ				area )

		{

			switch (m_oPictureBox.SizeMode)

			{

				case PictureBoxSizeMode.Normal:

				case PictureBoxSizeMode.AutoSize:

					area.SB = m_oPictureBox.Image.Size;



					return area;



				case PictureBoxSizeMode.StretchImage:

					return area;



				case PictureBoxSizeMode.CenterImage:

					// Centers the image, and a larger image gets negative offsets. Example: area
					// 100 by 60 with a 40 by 20 image gives offsets 30 and 20.
					area.HB	+=	(area.TB - m_oPictureBox.Image.Width) / 2;

					area.JB	+=	(area.UB - m_oPictureBox.Image.Height) / 2;

					area.SB	=	m_oPictureBox.Image.Size;



					return area;



				case PictureBoxSizeMode.Zoom:

					Size		imageSize	=	m_oPictureBox.Image.Size;



					// Uses the client rectangle rather than the padded area. Example: client 200
					// by 100 with a 50 by 50 image gives scale 2, a 100 by 100 image, and offsets
					// 50 and 0.
					float		scale	=	Math.Min( m_oPictureBox.ClientRectangle.Width / (float) imageSize.Width, m_oPictureBox.ClientRectangle.Height / (float) imageSize.Height );

					area.TB	= (int) (imageSize.Width * scale);

					area.UB	= (int) (imageSize.Height * scale);

					area.HB	= (m_oPictureBox.ClientRectangle.Width - area.TB) / 2;

					area.JB	= (m_oPictureBox.ClientRectangle.Height - area.UB) / 2;



					return area;



				default:

					return area;

			}

		}








		/// <summary>

		/// UJ

		/// </summary>

		/// <param name="handle"></param>



		protected override void	UJ	(	IntPtr			handle )

		{

			base.UJ( handle );

			UL();

		}






		/// <summary>

		/// VJ

		/// </summary>

		/// <param name="handle"></param>



		protected override void	VJ	(	IntPtr			handle )

		{

			base.VJ( handle );

			this.UL();

		}





		/// <summary>

		/// UK

		/// </summary>

		/// <param name="layout"></param>



		protected override void	UK	(	KH				layout )

		{

			// Set the border width from the picture box's border style.



			base.UK( layout );



			if (m_oPictureBox.BorderStyle == BorderStyle.FixedSingle)

			{

				// Border width follows the style: the system single border, the system 3D border,
				// or none.
				layout.OD = SystemInformation.BorderSize.Width;

			}

			else if (m_oPictureBox.BorderStyle == BorderStyle.Fixed3D)

			{

				layout.OD = SystemInformation.Border3DSize.Width;

			}

			else

			{

				layout.OD = 0;

			}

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

			// Paint the background.



			TI			backColor	=	new TI( m_oPictureBox.BackColor );



			// A transparent back colour or the Control colour paints the parent's background
			// instead of a solid fill.
			if (backColor.Y || backColor.GB == KnownColor.Control)

			{

				Control		backgroundSource	=	m_oPictureBox.Parent;



				// Take the background from the alternative control, if it

				// has a visible window.



				if (m_oParent != null && m_oParent.IsHandleCreated && CD.zb( m_oParent.Handle ))

				{

					backgroundSource = m_oParent;

				}



				this.ZL( canvas, backgroundSource, bounds, clip );

			}

			else if (backColor.FB)

			{

				// Other system colours are resolved through the skin rather than the system
				// palette.
				canvas.NB( clip, ((D) this.m_oSkin).KB( backColor.GB ) );

			}

			else

			{

				canvas.NB( clip, backColor );

			}



			// Paint the background image, if any.



			if (m_oPictureBox.BackgroundImage != null)

			{

				this.AM( canvas, bounds, clip, global::A.EJ.J );

			}



			// Apply the padding to the image area.



			Padding		padding	=	m_oPictureBox.Padding;



			// Padding.All is -1 when the sides differ, so the negative branch applies each side
			// separately.
			if (padding.All != 0)

			{

				if (padding.All > 0)

				{

					bounds.Q( padding.All );

				}

				else

				{

					bounds.Q( padding.Left, padding.Top, padding.Right, padding.Bottom );

				}

			}



			// Draw the image.



			if (m_oPictureBox.Image != null)

			{

				using (Graphics graphics = canvas.T( true ))

				{

					graphics.DrawImage( m_oPictureBox.Image, global::A.DJ.H( this.BM( bounds ) ) );

				}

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

			// Paint the border, if any.



			if (m_oPictureBox.BorderStyle != BorderStyle.None)

			{

				// The border is drawn after the base class has laid out the frame, and only when a
				// style other than None is set.
				this.m_oSkin.VB( canvas, bounds, m_oPictureBox.BorderStyle,

					NG.A

                     );

			}



			base.SK( canvas, bounds, dc );

		}

		

		

	}

}
