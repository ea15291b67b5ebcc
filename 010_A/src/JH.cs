/*
 * Keeps five replaceable TI colours, starting from the EH slots that DH maps to the control system
 * colours.
 */
namespace A
{
	///<summary>

	/// Global skin colour values.

	///</summary>
	internal sealed class JH
	{
		private TI			m_oLightColor;
		private TI			m_oLightLightColor;
		private TI			m_oDarkColor;
		private TI			m_oDarkDarkColor;
		private TI			m_oFaceColor;



		// *******************************************************************

		// Constructor

		// *******************************************************************



		public				JH		()

		{

			// Set initial property values.



			m_oLightColor	=	EH.Z;
			// Together with the line above, the constructor reads EH slots 22, 20, 16, 21 and 15.
			// DH ties these slots to ControlLight, ControlLightLight or ButtonHighlight,
			// ControlDark or ButtonShadow, ControlDarkDark, and Control or ButtonFace.
			m_oLightLightColor	=	EH.X;
			m_oDarkColor	=	EH.T;
			m_oDarkDarkColor	=	EH.Y;
			m_oFaceColor	=	EH.S;
		}






		/// <summary>
		/// Returns a fixed label, the same for every instance.
		/// </summary>
		public override string	ToString	()

		{

			return "GLOBALS";

		}

		




		/// <summary>
		/// Each setter replaces only this instance's field; the shared EH entries stay unchanged.
		/// </summary>
		public			TI		F

        {

            get

            {

                return m_oLightColor;

            }

            set

            {

                m_oLightColor = value;

            }

        }






		public			TI		G

        {

            get

            {

                return m_oLightLightColor;

            }

            set

            {

                m_oLightLightColor = value;

            }

        }






		public			TI		H

        {

            get

            {

                return this.m_oDarkColor;

            }

            set

            {

                this.m_oDarkColor = value;

            }

        }






		public			TI		I

        {

            get

            {

                return this.m_oDarkDarkColor;

            }

            set

            {

                this.m_oDarkDarkColor = value;

            }

        }






		public			TI		J

        {

            get

            {

                return m_oFaceColor;

            }

            set

            {

                m_oFaceColor = value;

            }

        }
	}

}
