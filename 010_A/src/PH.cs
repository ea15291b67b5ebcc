using System;



using System.Runtime.InteropServices;



namespace A

{



	///<summary>

	/// Skins a popup menu window.

	///</summary>

	///<remarks>

	/// Counts the open menus. While a single menu is open and PQ holds a

	/// position, the menu's vertical position is forced to it.

	///</remarks>

	internal sealed class PH: a

	{

        private const int WM_WINDOWPOSCHANGING = 70;

        private const uint SWP_NOMOVE = 2;

        private VE m_oSkin;



		



		

		/// <summary>
		/// Each instance adds one to the shared open-menu count. EJ subtracts it when the window is
		/// released.
		/// </summary>
		public PH(IntPtr hwnd) : base(hwnd)

		{

			// One additional menu open.



			QQ += 1;

		}









		private static EJ s_oPosition = global::A.EJ.J;

        private static int s_nOpenMenus = 0;

		

		

		

		protected override void QJ(ref a.N m)

		{

			switch (m.ac)

			{

				case WM_WINDOWPOSCHANGING:

					this.OQ( ref m );

					break;



				default:

					base.QJ( ref m );

					break;

			}

		}

		

		

		

		private void OQ (ref a.N m)

		{

			// The base handler runs first, so the forced position overrides whatever it wrote into
			// the WINDOWPOS.
			base.QJ ( ref m );



			// Applies only to a single open menu. Submenus, which raise the count above 1, keep
			// their own position.
			if (QQ <= 1)

			{

				EJ			position	= PQ;



				if (!position.I)

				{

					CD.CC windowPos = default(CD.CC);



					windowPos = (CD.CC) Marshal.PtrToStructure( m.B, typeof(CD.CC) );



					// Respects SWP_NOMOVE. Writing a position when no move was requested would
					// have no effect.
					if ((windowPos.ff & SWP_NOMOVE) != SWP_NOMOVE)

					{

						// Only the vertical field is replaced, and the horizontal position is left
						// as requested.
						windowPos.fe = PQ.O;

						Marshal.StructureToPtr( windowPos, m.B, false );

					}

				}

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

			this.m_oSkin = (VE) value;



			    base.GJ = value;

            }

		}

		

		

		



		///<summary>

		/// EJ

		///</summary>

		///<remarks>

		/// Releases the window and lowers the count of open menus.

		///</remarks>



		public override void EJ ()

		{

			base.EJ ();



			// Must pair with the increment in the constructor, or QQ drifts and the one-menu check
			// in OQ stops applying.
			PH.QQ -= 1;

		}

		

		

		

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

		

		

		

		protected override void UJ(IntPtr handle)

		{

			base.UJ (handle);

		}





		public static EJ PQ

		{

			get

			{

				return s_oPosition;

			}

			set

			{

				s_oPosition = value;

			}

		}





		public static int QQ

		{

			get

			{

				return s_nOpenMenus;

			}

			set

			{

				s_nOpenMenus = value;

			}

		}

	}

}
