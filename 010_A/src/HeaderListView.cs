/*
 * Wraps a WinForms ListView so that it can be skinned. It finds the list's child window of class
 * "SysHeader32", either when the wrapper attaches or later when the list reports a child creation,
 * and raises HeaderCreatedEvent with that handle. The list's back and fore colors are saved at
 * construction. While the skin is active, they are replaced with colors from the stencil; when the
 * skin is removed or the wrapper detaches, the saved colors are put back. After each color change,
 * WM_SYSCOLORCHANGE is sent to the list. The border width reported in UK and the border drawn in
 * SK both follow the list's BorderStyle, so the two methods must stay in step.
 */
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace A
{
	#region HeaderListView
	sealed class HeaderListView : NB, JB, S
	{
		/// <summary>
		/// Assigned through GJ as an OE. _EnableSkin also casts it to D, so the assigned value must
		/// be of both types.
		/// </summary>
		OE m_stencil;
		ListView mListView;
		IntPtr mHeader;
		/// <summary>
		/// Captured before any skin colors are applied. _EnableSkin reads these values to decide
		/// which colors to replace, and _DisableSkin restores them.
		/// </summary>
		Color mOldBackColor;
		Color mOldForeColor;

		public HeaderListView(ListView c) : base(c, new LH())
		{
			mListView = c;
			mOldBackColor = mListView.BackColor;
			mOldForeColor =  mListView.ForeColor;
		}

		#region Hook

		protected override void QJ(ref Message m)
		{
			// Only while MJ is true are these mouse and non-client messages diverted to PL. When
			// MJ is false, they fall through to the normal switch below.
			if(MJ)
			{
				switch(m.Msg)
				{
					case   0x00A0: //WM_NCMOUSEMOVE
					case   0x00A1: //WM_NCLBUTTONDOWN
					case   0x00A2: //WM_NCLBUTTONUP
					case   0x00A3: //WM_NCLBUTTONDBLCLK
					case   0x00A4: //WM_NCRBUTTONDOWN
					case   0x00A5: //WM_NCRBUTTONUP
					case   0x0200: //WM_MOUSEMOVE
					case   0x0202: //WM_LBUTTONUP
						PL(ref m);
						return;
					default:
						break;
				}
			}

			switch(m.Msg)
			{
				case 0x0210: //WM_PARENTNOTIFY
					WmParentNotify(ref m);
					break;
				case 0x9400:
					WmBkColor(ref m);
					break;
				default:
					base.QJ(ref m);
					break;
			}
		}

		void WmBkColor(ref Message m)
		{
			// Answers this message with a fixed value and never passes it to the base handler.
			m.Result = new IntPtr(0x01000000);
		}

		void WmParentNotify(ref Message m)
		{
			// The base handler runs first, so default processing of the notification finishes
			// before the header is looked up.
			base.QJ(ref m);

			//WM_CREATE of a child window
			if(global::A.J.K(m.WParam) == 1 && mHeader == IntPtr.Zero)
			{
				// The mHeader check means only the first header found raises the event, whether it
				// was found here or in UJ.
				mHeader = CD.D(m.HWnd,IntPtr.Zero,"SysHeader32",IntPtr.Zero);
				if(mHeader != IntPtr.Zero)
					ListViewEvent(this,new KM(mHeader));
			}
		}
		#endregion 

		#region Skin Methods
		public override object GJ
		{
			get
			{
				return m_stencil;
			}
			set
			{
                m_stencil = (OE)value;
                base.GJ = value;
			}
		}

		public override void FJ()
		{
			base.FJ();

			if(HJ)
			{
				_EnableSkin();
				// When HJ holds after FJ, the skin colors are applied again, and WM_SYSCOLORCHANGE
				// is sent with zero parameters.
				CD.B(OJ, 0x0015u, 0, 0u); //WM_SYSCOLORCHANGE
			}
		}

		void S.BK()
		{
			_EnableSkin();
		}

		void S.CK()
		{
			_DisableSkin();
		}

        void _EnableSkin()
		{
			// With NJ false, the list's colors are never touched. The same holds in _DisableSkin.
			if(NJ)
			{
				TI color = new TI(mOldBackColor);
				// Worked case: a saved back color of KnownColor.Window becomes the stencil's YB.
				// Any other saved color with FB set is mapped by its known color through D.JB. A
				// saved color with FB clear stays as it is.
				if(color.GB == KnownColor.Window)
				{
					mListView.BackColor = this.m_stencil.YB.V();
				}
				else if(color.FB)
				{
					mListView.BackColor = ((D)m_stencil).JB(color.GB).V();
				}

				TI colorfg = new TI(mOldForeColor);
				if(colorfg.GB == KnownColor.WindowText)
				{
					mListView.ForeColor = this.m_stencil.XB.V();
				}
				else if(colorfg.FB)
				{
					mListView.ForeColor = ((D)m_stencil).JB(colorfg.GB).V();
				}
			}

		}

		void _DisableSkin()
		{
			if(NJ)
			{
				mListView.BackColor = mOldBackColor;
				mListView.ForeColor = mOldForeColor;
			}
		}

		#endregion

		#region Event

		JM m_EventListViewEventHandler;
		/// <summary>
		/// The Synchronized attribute makes add and remove lock on this instance, so concurrent
		/// subscriptions do not lose handlers.
		/// </summary>
		public event JM HeaderCreatedEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add{m_EventListViewEventHandler += value;}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove{m_EventListViewEventHandler -= value;}
		}
		// JB's name for the same event.
		event JM JB.FC
		{
			add{HeaderCreatedEvent += value;}
			remove{HeaderCreatedEvent -= value;}
		}

		void ListViewEvent(object sender,KM e)
		{
			// With no subscribers, raising the event does nothing.
			if(m_EventListViewEventHandler != null)
				m_EventListViewEventHandler(sender,e);
		}

		#endregion 

		#region Lifetime

		public nint HK { get{return mHeader;} }

		/// <summary>
		/// On explicit disposal while KJ is false, the handlers, the list and the stencil are
		/// released before the base disposal runs.
		/// </summary>
		protected override void RJ(bool disposing)
		{
			if(disposing && !KJ)
			{
				m_EventListViewEventHandler = null;
				mListView = null;
				m_stencil = null;
			}
			base.RJ(disposing);
		}

		protected override void UJ(nint hwnd) 
		{
			// The steps run in this order: base attach, header lookup and event, UL, skin colors,
			// WM_SYSCOLORCHANGE, and finally YJ.
			base.UJ(hwnd);
			//What is Address of this control‘s Header
			mHeader = CD.D(hwnd,IntPtr.Zero,"SysHeader32",IntPtr.Zero);
			if(mHeader != IntPtr.Zero)
				ListViewEvent(this,new KM(mHeader));

			UL();

			_EnableSkin();

			CD.B(hwnd, 0x0015u, 0, 0u); //WM_SYSCOLORCHANGE

			YJ();
		}

		protected override void VJ(nint hwnd)
		{
			base.VJ (hwnd);
			// Detaching mirrors attaching: the saved colors are restored, and the list is told to
			// refresh its system colors.
			UL();

			_DisableSkin();

            CD.B(hwnd, 0x0015u, 0, 0u); //WM_SYSCOLORCHANGE

			YJ();
		}
		#endregion

		#region Paint
		protected override void UK(KH e)
		{
			base.UK (e);
			// Worked case: Fixed3D reports the stencil's CC as the border width, FixedSingle
			// reports 1, and no border reports 0.
			if(mListView.BorderStyle == BorderStyle.Fixed3D)
			{
				e.OD = m_stencil.CC;
			}
			else if(mListView.BorderStyle == BorderStyle.FixedSingle)
			{
				e.OD = 1;
			}
			else
			{
				e.OD = 0; 
			}
		}

		protected override void SK(QJ g,DJ rc, nint hWnd)
		{
			// The border matching the width from UK is drawn before the base painting runs.
			if(mListView.BorderStyle == BorderStyle.Fixed3D)
				m_stencil.VB(g,rc,global::A.XK.A);
			else if(mListView.BorderStyle == BorderStyle.FixedSingle)
				g.JB(rc,TI.O);

			base.SK (g,rc,hWnd);
		}
		#endregion
	} 
	#endregion
}
