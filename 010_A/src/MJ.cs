using System;
using System.Windows.Forms;
using System.Runtime.Versioning;

namespace A
{
	using System;
	using System.Windows.Forms;
	using System.Runtime.Versioning;

	/// <summary>
	/// Tooltip hook: it fills the background itself, repaints after text changes and answers the
	/// margin request.
	/// </summary>
	internal sealed class MJ : a {
		private ME m_Params;

		/// <summary>
		///		Creates a new tooltip hook.
		/// </summary>
		/// <param name="hTooltip">
		///		Handle of the tooltip.
		/// </param>
		public MJ(IntPtr hTooltip) : base(hTooltip) {
			return;
		}

		/// <summary>
		///		Asigns a message to the class.
		/// </summary>
		protected override void QJ(ref a.N message) {

			switch(message.ac) {

				// WM_ERASEBKGND
				case 20:

					// Paint message
					EraseBackground(ref message);

					break;

				// WM_SETTEXT
				case 12:

					// Update text and re-paint
					HandleSetText(ref message);

					break;

				// Margin request
				case 37176:

					// Process message
					HandleMarginRequest(ref message);
					break;

				default:

					// Fire original winproc
					base.QJ(ref message);

					break;
			}
		}

		/// <summary>
		///		Re-paints a tooltip.
		/// </summary>
		private void EraseBackground(ref a.N message) {

			// Retrieve rectangle
			CD.WB cBounds;
			// For this hook message.C carries the device context to paint.
			CD.D(message.C, out cBounds);

			// Convert to C# rectangle
			DJ nBounds = J.M(cBounds);

			// Rectangle is the part that must get painted?
			if(nBounds.J) 
			{
				// Retrieve cliprect and size
				DJ nClip = J.Y(message.A);

				// Create graphics object
				QJ nGraphics = m_Params.IB(nClip.SB);

				// Set clipping rectangle
				nGraphics.BB(nBounds);

				// Paint tooltip background
				nGraphics.NB(nBounds, TI.Q);

				// Paint cached window
				nGraphics.XB(message.C, nBounds);
			}

			// Set result
			message.D = new IntPtr(1);
		}

		/// <summary>
		///		Retrieves the border size of a tooltip.
		/// </summary>
		private void HandleMarginRequest(ref a.N message) 
		{
			// Write size to message parameter
			CD.Q(message.C, m_Params.XB.Z);
			CD.P(message.C, m_Params.YB.Z);

			// Write size to message result
			message.D = m_Params.AC.H;
		}

		/// <summary>
		///		Allows a tooltip to get painted and resets the result value.
		/// </summary>
		private void HandleSetText(ref a.N message) {
			
			// Fire original winproc
			base.QJ(ref message);

			// Re-paint tooltip
			ZJ();

			// Reset result value
			message.D = new IntPtr(1);
		}

		/// <summary>
		///		Returns extra parameters.
		/// </summary>
		public override object GJ {
			get {
				return m_Params;
			}
			set {
				m_Params = (ME)value;
				base.GJ = value;
			}
		}

		/// <summary>
		///		Called when hook is about to be removed.
		/// </summary>
		protected override void RJ(bool disposing) {

			// Null references?
			if(disposing == true && KJ == false) {

				// Null references
				m_Params = null;
			}

			// Do base stuff
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle)
        {
			base.UJ(handle);
		}
	}
}
