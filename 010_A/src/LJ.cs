using System;
using System.Windows.Forms;
using System.Runtime.Versioning;

namespace A
{
	using System;
	using System.Windows.Forms;
	using System.Runtime.Versioning;

	/// <summary>
	/// Minimal hook: it forwards every message, handing them to PL only when MJ is set.
	/// </summary>
	internal sealed class LJ : L 
	{

		private System.Windows.Forms.Control m_Control;
		private D m_Params;

		/// <summary>
		///		Creates a new hook.
		/// </summary>
		/// <param name="control">
		///		Control which will be handled by the hook.
		/// </param>
		public LJ(System.Windows.Forms.Control control) : base(control) 
		{
			m_Control = control;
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
				// The getter returns this field, so the value must be a D; any other type throws
				// InvalidCastException here, before the base class is updated.
				m_Params = (D)value;			
				base.GJ = value;
			}
		}

		/// <summary>
		///		Called when theme has been changed.
		/// </summary>
		public override void FJ() {

			// Do base stuff
			base.FJ();
		}

		[ResourceExposure(ResourceScope.None)]
		protected override void QJ(ref System.Windows.Forms.Message message) 
		{
			// When MJ is false the hook is transparent and the original procedure handles
			// everything.
			if(MJ == false) {

				// Fire original winproc
				base.QJ(ref message);
			}
			else {

				// Paint message through helper class (automatically fires original winproc)
				PL(ref message);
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
				m_Params = null;
			}

			// Do base stuff
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle) 
		{
			base.UJ(handle);
		}

		protected override void VJ(IntPtr handle) 
		{
			base.VJ(handle);
		}
	}
}
