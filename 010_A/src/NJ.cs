using System;
using System.Windows.Forms;
using System.Runtime.Versioning;

namespace A
{
	using System;
	using System.Windows.Forms;
	using System.Runtime.Versioning;


	/// <summary>
	/// Window hook that skins the non-client frame, borders and scrollbars of a native window.
	/// </summary>
	internal sealed class NJ : DD 
	{
		private const uint KeyFirstMessage = 256u;
		private NE m_Params;
		private int m_nStyle;
		private int m_nExStyle;
		
		// Specifies whether the window is not a tool window.
		private bool m_bNoToolWindow;

		// Specifies whether the deferred repaint message was posted.
		private bool m_bRepaintPosted;

		/// <summary>
		///		Creates a new window hook.
		/// </summary>
		/// <param name="hWindow">
		///		Handle of the window.
		/// </param>
		public NJ(IntPtr hWindow) : base(hWindow, new LH()) {
			return;
		}

		protected override void QJ(ref a.N message) 
		{
			// Is message painted through helper class?
			if(MJ == true)
			{
				// Retrieve opcode
				int nMessage = message.ac;

				// Message needs to be repainted?
				switch(nMessage) {

					// Non client mouse messages and mouse move / left button up
					case 160:
					case 161:
					case 162:
					case 163:
					case 164:
					case 165:
					case 512:
					case 514:

						// Paint message through helper class (automatically fires original winproc)
						PL(ref message);

						// Exit method
						return;
				}
			}

			switch(message.ac) {

				// WM_PAINT
				case 15:

					// Fire original winproc
					HandlePaint(ref message);
					break;

				// WM_PRINT
				case 791:

					// Fire original winproc
					HandlePrint(ref message);
					break;

				// Deferred repaint message
				case 14598:

					// Repaint window if required
					HandleDeferredRepaint(ref message);
					break;

				// Border size request
				case 37172:

					// Process message
					HandleBorderSizeRequest(ref message);
					break;

				default:
					base.QJ(ref message);
					break;
			}
		}

		private void HandlePaint(ref a.N message) 
		{
			// Fire original winproc
			base.QJ(ref message);

			// Post the deferred repaint message once
			if (!m_bRepaintPosted) 
			{
				m_bRepaintPosted = true;
				CD.B(OJ, 14598u, 0, 0u);
			}
		}

		private void HandleDeferredRepaint(ref a.N message) 
		{
			// Repaint required?
			if (TO.GD.I) 
			{
				// Repaint window
				RM();
			}

			// Reset result
			message.D = IntPtr.Zero;
		}
		
		private void HandlePrint(ref a.N message) 
		{
			// Fire original winproc
			base.QJ(ref message);

			// Split parameters
			int nFlags = J.p(message.B);

			// Non client area must be printed?
			if ((nFlags & 2) != 0) {

				// Parse device context
				IntPtr hDc = message.C;

				// Retrieve window bounds
				DJ nClip = J.W(message.A);

				// Create graphics object
				QJ cGraphics = m_Params.IB(nClip.SB);

				// Y and Z bracket painting on the caller's DC; Z must follow every Y.
				cGraphics.Y(hDc);

				// Paint non client area
				SK(cGraphics, nClip, IntPtr.Zero);

				cGraphics.Z(hDc);
			}
		}

		private void HandleBorderSizeRequest(ref a.N message) 
		{
			// Force to repaint
			if(KJ == true || NJ == false) {

				// Paint message through helper class (automatically fires original winproc)
				PL(ref message);
				return;
			}
			
			// Parse parameters
			IntPtr hParam = message.C;

			// When yx reports false for the window, only the ZB area is written and BC is
			// returned; otherwise both XB and YB are written with AC.
			if(CD.yx(OJ) == false) {

				// Write area to message parameter
				CD.P(hParam, m_Params.ZB.Z);

				// Write area to message result
				message.D = m_Params.BC.H;
				return;
			}
			
			// Write border area to message parameter
			CD.Q(hParam, m_Params.XB.Z);
			CD.P(hParam, m_Params.YB.Z);

			// Write border area to message result
			message.D = m_Params.AC.H;
		}

		/// <summary>
		///		Returns extra parameters.
		/// </summary>
		public override object GJ {
			get {
				return m_Params;
			}
			set {
				m_Params = (NE)value;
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
			// Do base stuff
			base.UJ(handle);

			// Cache window styles (GWL_STYLE, GWL_EXSTYLE)
			m_nStyle = J.D(handle, -16);
			m_nExStyle = J.D(handle, -20);

			// Send internal notification
			CD.C(CD.zf(handle), 14601u, handle, IntPtr.Zero);

			// Parse flag (WS_EX_TOOLWINDOW not set)
			m_bNoToolWindow = (m_nExStyle & 128) == 0;

			// No tool window and visible?
			if(m_bNoToolWindow == true && CD.zb(handle) == true) {

				// Re-paint window
				RM();
			}
			else {

				// Default initialization
				YJ();
			}
		}

		protected override void VJ(IntPtr handle) 
		{
			// Do base stuff
			base.VJ(handle);

			// Restore drawing
			RM();

			// Default initialization
			YJ();
		}

		/// <summary>
		///		Retrieves the border size of the window.
		/// </summary>
		protected override void UK(KH metrics) 
		{
			// Do base stuff
			base.UK(metrics);

			// Window has a 3D edge (WS_EX_STATICEDGE | WS_EX_CLIENTEDGE)?
			if((m_nExStyle & 131584) != 0) {
				metrics.OD = m_Params.CC;
				return;
			}

			// Retrieve flags
			int nStyle = m_nStyle;

			// Has border (WS_BORDER)?
			if((nStyle & 8388608) != 0) {
				metrics.OD = 1;
				return;
			}

			// No border
			metrics.OD = 0;
		}

		/// <summary>
		///		Paints the non client area.
		/// </summary>
		protected override void SK(QJ graphics, DJ bounds, IntPtr hParam) 
		{
			// Window has a 3D edge?
			if((m_nExStyle & 131584) != 0) {

				// Paint outer border
				if(TO.OD > 1) {
					NO(graphics, bounds, m_Params.AC);
				}

				// Paint background
				m_Params.VB(graphics, bounds, PG.A);
			}

			// Repaint border of classic window
			else if((m_nStyle & 8388608) != 0) {

				// Paint border
				graphics.JB(bounds, TI.O);
			}

			// Do base stuff
			base.SK(graphics, bounds, hParam);
		}

		/// <summary>
		///		Checks scrollbar states.
		/// </summary>
		protected override void EL(MH scrollBar) 
		{
			// Scrollbar handling enabled?
			if(XO == false) {

				// Scrollbar is not disabled and has to be updated?
				bool bOnScroll = scrollBar.VD > 0 && scrollBar.VD <= scrollBar.UD && (scrollBar.TD != scrollBar.UD);
				if(bOnScroll != scrollBar.HE) {

					// Store state
					scrollBar.HE = bOnScroll;

					// Pick correct style (WS_VSCROLL or WS_HSCROLL)
					int nStyle = scrollBar.SD == SG.B ? 2097152 : 1048576;

					// Parse window style
					int nFlags = J.D(OJ, -16);
		
					// Set style
					if(bOnScroll == true) {
						nFlags |= nStyle;
					}
					else {
						nFlags &= ~nStyle;
					}

					// Store new window style
					J.G(OJ, -16, (int)nFlags);

					// Re-paint whole window
					RM();
				}
			}
		}

		protected override bool GL 
		{
			get {
				return m_bNoToolWindow;
			}
		}
	}
}
