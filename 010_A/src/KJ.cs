using System;
using System.Windows.Forms;
using System.Runtime.Versioning;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace A
{
	using System;
	using System.Windows.Forms;
	using System.Runtime.Versioning;
	using System.Drawing;

	/// <summary>
	/// Hook that skins a plain control: it paints the background itself on WM_ERASEBKGND and swaps
	/// system fore/back colours for themed ones while the theme is active.
	/// </summary>
	internal sealed class KJ : L, R, S {

		private System.Windows.Forms.Control m_Control;
		private System.Windows.Forms.Control m_Content;
		private D m_Params;
		private System.Drawing.Color m_ForeColor;
		private System.Drawing.Color m_BackColor;

		/// <summary>
		///		Creates a new hook.
		/// </summary>
		/// <param name="control">
		///		Control which will be handled by the hook.
		/// </param>
		public KJ(System.Windows.Forms.Control control) : base(control) 
		{
			m_Control = control;

			// Save old colors
			m_ForeColor = m_Control.ForeColor;
			m_BackColor = m_Control.BackColor;
		}
		
		/// <summary>
		///		Gets/sets extension parameters.
		/// </summary>
		public override object GJ 
		{
			get
			{
				return m_Params;
			}
			set
			{
				// The getter returns this field, so the value must be a QD; any other parameter
				// type throws InvalidCastException here, before the base class is updated.
				m_Params = (QD)value;			
				base.GJ = value;
			}
		}

		/// <summary>
		///		Called when theme has been changed.
		/// </summary>
		public override void FJ() {

			// Do base stuff
			base.FJ();

			// Theme is active?
			if(HJ)
			{
				// Re-paint control
				ApplyColors();
			}
		}

		/// <summary>
		///		Applies the skin colors to the control.
		/// </summary>
		void S.BK() {

			// Re-paint control
			ApplyColors();
		}

		/// <summary>
		///		Restores the original colors of the control.
		/// </summary>
		void S.CK() {

			// Re-paint control
			RestoreColors();
		}

		/// <summary>
		/// Gets/sets the content control of a container control.
		/// </summary>
		System.Windows.Forms.Control R.AK 
		{
			get
			{
				return m_Content;
			}
			set
			{
				m_Content = value;
			}
		}

		[ResourceExposure(ResourceScope.None)]
		protected override void QJ(ref System.Windows.Forms.Message message) 
		{

			// Retrieve opcode
			int nMessage = message.Msg;

			switch(nMessage) {

				// WM_ERASEBKGND
				case 20:
					EraseBackground(ref message);					
					break;

				default:
					base.QJ(ref message);
					break;
			}
		}

		private void EraseBackground(ref System.Windows.Forms.Message message) 
		{
			// The custom path runs only when RB is set and the message carries a device context in
			// WParam; otherwise the original window procedure erases as usual.
			if (m_Params.RB && message.WParam != System.IntPtr.Zero) {
				IntPtr hPaintDc = message.WParam;

				// Retrieve rectangle
				CD.WB cBounds;
				CD.D(hPaintDc, out cBounds);

				// Convert to C# rectangle
				DJ nBounds = global::A.J.M(cBounds);

				// Rectangle is the part that must get painted?
				if (nBounds.J) 
				{
					// Retrieve cliprect and size
					DJ nClip = global::A.J.Y(message.HWnd);

					// Create graphics object
					QJ cGraphics = m_Params.IB(nClip.SB);

					// Set clipping rectangle
					cGraphics.BB(nBounds);

					// Paint parent background
					GN(cGraphics, nClip, nBounds);

					// Paint cached window
					cGraphics.XB(hPaintDc, nBounds);
				}

				// Set result
				message.Result = new System.IntPtr(1);
			} else {

				// Fire original winproc
				base.QJ(ref message);
			}
		}
		
		/// <summary>
		///		Called when hook is about to be removed.
		/// </summary>
		protected override void RJ(bool disposing) 
		{

			// Null references?
			if (disposing && !KJ) 
			{
				// Null references, otherwise we will get a circular reference
				m_Control = null;
				m_Content = null;
				m_Params = null;
			}

			// Do base stuff
			base.RJ(disposing);
		}

		/// <summary>
		/// Paints the background of the control.
		/// </summary>
		internal void GN(QJ graphics, DJ clip, DJ bounds) 
		{
			// Parse control color
			TI nColor = new TI(m_Control.BackColor);

			// Transparency color?
			if (nColor.Y) {

				// Use the parent control as background source
				System.Windows.Forms.Control hParent = m_Control.Parent;

				// Content control is available and visible?
				if (m_Content != null && m_Content.IsHandleCreated && CD.zb(m_Content.Handle)) {
					hParent = m_Content;
				}

				// Paint control background
				ZL(graphics, hParent, clip, bounds);

			// System color?
			} else if (nColor.GB == KnownColor.Control) {

				// Paint background
				graphics.NB(bounds, m_Params.LB);

			// Converted system color?
			} else if(nColor.FB) {

				// FB marks a system colour other than KnownColor.Control; it is mapped through the
				// theme's KB table rather than painted as-is.
				graphics.NB(bounds, m_Params.KB(nColor.GB));

			// Valid color?
			} else {

				// Paint color
				graphics.NB(bounds, nColor);
			}

			// Control has background image?
			if(m_Control.BackgroundImage != null) 
			{
				// Create rectangle
				DJ nRect = global::A.DJ.H(m_Control.DisplayRectangle);

				// Paint overlaying background picture
				AM(graphics, nRect, bounds, nRect.OB);
			}
		}

		/// <summary>
		///		Re-paints the control.
		/// </summary>
		private void ApplyColors() {    

			// Failures from colour setters are swallowed, so applying a theme never throws out of
			// the hook.
			try {

				// Control's back color was from system color set?
				if(m_Params.RB == false && m_Params.TB == true && m_BackColor.IsSystemColor == true) {

					// Apply skin based back color
					m_Control.BackColor = m_Params.JB(m_BackColor.ToKnownColor()).V();
				}

				// Control's fore color was from system color set?
				if(m_Params.TB == true && m_ForeColor.IsSystemColor == true) {

					// Apply skin based fore color
					m_Control.ForeColor = m_Params.JB(m_ForeColor.ToKnownColor()).V();
				}
			}
			catch {
			}
		}
	
		/// <summary>
		///		Restores the control colors with system default values.
		/// </summary>
		private void RestoreColors() {

			try {

				// Control's back color was from system color set?
				if(m_Params.RB == false && m_Params.TB == true && m_BackColor.IsSystemColor == true) {

					// Apply control colors
					m_Control.BackColor = m_BackColor;
				}

				// Control's fore color was from system color set?
				if(m_Params.TB == true && m_ForeColor.IsSystemColor == true) {

					// Apply control colors
					m_Control.ForeColor = m_ForeColor;
				}
			}
			catch {
			}
		}

		/// <summary>
		/// On attach the themed colours are applied after the base hook is set up, then YJ runs.
		/// </summary>
		protected override void UJ(IntPtr handle) 
		{
			base.UJ(handle);

			// Re-paint control
			ApplyColors();

			// Default initialization
			YJ();
		}

		/// <summary>
		/// On detach the base is released first, then colours are restored.
		/// </summary>
		protected override void VJ(IntPtr handle) 
		{
			base.VJ(handle);

			// Re-paint control
			RestoreColors();

			// Default initialization
			YJ();
		}
	}
}
