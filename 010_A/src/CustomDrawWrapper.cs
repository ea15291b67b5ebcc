/*
 * Intercepts two messages on a wrapped window and hands their drawing to the owner object D; all
 * other messages go to the base handler. For a background erase, it takes the clip box of the
 * device context and, if that box is non-empty, asks the owner for a drawing surface sized to the
 * client area and draws the clipped area with the owner's LB value. For custom-draw notifications,
 * only item 1 is drawn by the owner; every other item is left to the control.
 */
using System;
using System.Runtime.InteropServices;

namespace A
{

	#region CustomDrawWrapper
	internal sealed class CustomDrawWrapper : a
	{
		/// <summary>
		/// Set only through the GJ setter. Both message handlers dereference it, so it must be
		/// assigned before erase or notify messages arrive.
		/// </summary>
		private D m_owner;
		public CustomDrawWrapper(nint handle):base(handle){}

		protected override void QJ(ref a.N m)
		{
			switch ( m.ac )
			{
				case 0x0014: //WM_ERASEBKGND
					WmEraseBkgnd(ref m);
					break;
				case 0x004E: //WM_NOTIFY
					WmNotify(ref m);
					break;
				default:
					base.QJ (ref m);
					break;
			}
		}
		
		void WmNotify(ref a.N m)
		{
			CD.TC header = (CD.TC)Marshal.PtrToStructure(m.B,typeof(CD.TC));
			if(header.hc == -12) //NM_CUSTOMDRAW
			{
				CD.UC info = (CD.UC)Marshal.PtrToStructure(m.B,typeof(CD.UC));
				if(info.hd == 0x00000001) //CDDS_PREPAINT
				{
					// Answering the prepaint stage with this value makes the control send a
					// separate item-prepaint notification for each item, which the branch below
					// handles.
					m.D = new IntPtr(0x20); //CDRF_NOTIFYITEMDRAW
					return;
				}
				if(info.hd == 0x00010001) //CDDS_ITEMPREPAINT
				{
					// The item number is read from the notification. When it is 1, the owner draws
					// into info.he between the Y and Z calls.
					int item = (int)((IntPtr)info.B).ToInt64();
					if(item == 1)
					{
						DJ rc = J.Y(m.A);
						QJ g = m_owner.IB(rc.SB);
						g.Y(info.he);
						g.NB(rc, m_owner.LB);
						g.Z(info.he);
					}
				}
				// Returning zero for every other stage and item lets the control do its own
				// default drawing.
				m.D = new IntPtr(0);
				return;
			}
			base.QJ(ref m);
		}

		void WmEraseBkgnd(ref a.N m)
		{
			CD.WB clip;
			CD.D(m.C, out clip);
			DJ rc = J.M(clip);
			// An empty clip box skips drawing, but the message is still answered below.
			if(rc.J)
			{
				DJ client = J.Y(m.A);
				QJ g = m_owner.IB(client.SB);
				g.BB(rc);
				g.NB(rc, m_owner.LB);
				g.XB(m.C, rc);
			}
			// A result of 1 reports the background as erased, even when nothing was drawn, so
			// default erasing never runs.
			m.D = new IntPtr(1);
		}

		#region LifeTime		
		public override object GJ
		{
			get
			{
				return m_owner;
			}
			set
			{
				m_owner = (D)value;
				base.GJ = value;
			}
		}


		protected override void RJ(bool disposing)
		{
			// The owner reference is dropped only on explicit disposal, and only while KJ is
			// false.
			if(disposing && !KJ)
			{
				m_owner = null;
			}

			base.RJ (disposing);
		}

		protected override void UJ(nint handle) 
		{
			base.UJ (handle);
		}
		#endregion
	}
	#endregion
}
