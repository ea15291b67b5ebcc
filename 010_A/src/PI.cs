/*
 * Lays out a window frame from a border rectangle and hit-tests points against the result. Callers
 * set the flags and sizes through the properties (caption, buttons, menu, border width, heights,
 * scroll sizes, window state) and then call DD with the border. DD fills oRegions, oTextRegion,
 * oMenu and oCentralFrame, and passes scroll-bar rectangles to oTitleBar and rh. ED reads only
 * those stored regions, so its answers reflect the last DD call. The remaining accessors expose
 * single slots of oRegions by fixed index.
 */
namespace A
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using TelsaNex.Drawing;

	internal sealed class PI : KH, IF
	{
		private const int _HT_BORDER_TOP = 2;
		private const int _HT_BORDER_LEFT = 2;
		private const int _HT_BORDER_RIGHT = 2;
		private const int _HT_CAPTION_SIZE = 16;
		private const int _HT_TOP_EMPTY_SIZE = 1;
		private const int _HT_CLOSEBUTTON_RIGHT_MARGIN = 4;
		private const int _HT_CLOSEBUTTON_TOP_MARGIN = 2;
		private const int _HT_CLOSEBUTTON_WIDTH = 19;
		private const int _HT_CLOSEBUTTON_HEIGHT = 16;
		private const int _HT_MENUBUTTON_WIDTH = 19;
		private const int _HT_MENUBUTTON_HORZ_SPACING = 3;
		private const int _HT_MENUBUTTON_VERT_SPACING = 4;
		private const int _HT_MENUBUTTON_TOP_MARGIN = 13;
		private const int _HT_MAXBUTTON_WIDTH = 16;
		private const int _HT_MINBUTTON_WIDTH = 16;
		private const int _HT_MENU_TOPMARGIN = 2;

		private XH rh;
		private MN oTitleBar;
		private DJ oBorder;
		private DJ oCentralFrame;
		private DJ oEditedMenu;
		private DJ oMenu;
		private DJ oEditedMinButton;
		private DJ oEditedMaxButton;
		private DJ oEditedCloseButton;
		private DJ oTextRegion;
		/// <summary>
		/// Holds 26 slots by fixed index: 0 caption; 6, 7 and 8 border strips; 12 system menu; 13,
		/// 15, 19 and 21 menu buttons; 14, 16, 17 and 22 caption buttons; 24 client area; 25 size
		/// box.
		/// </summary>
		private DJ[] oRegions;
		private Margins oSelector;
		private FormWindowState oState;
		private bool showCaption;
		private bool showSystemMenu;
		private bool showMinimizeButton;
		private bool showMaximizeButton;
		private bool showCloseButton;
		private bool showHelpButton;
		private bool showMenuButtons;
		private bool useEditedButtons;
		private bool showMenu;
		private bool alternateMargin;
		private int vScrollWidth;
		private int hScrollHeight;
		private int borderWidth;
		private int menuHeight;
		private int buttonHeight;
		private int captionHeight;
		private Size oCaisson;
		private int buttonMargin;
		private int topResizeHeight;
		private int maximizedInset;
		private int frameOffset;
		private int clientInset;
		public PI()
		{
			oTitleBar = new MN();
			this.rh = new XH();
			this.oRegions = new DJ[26];
			showCaption = true;
			showMinimizeButton = true;
			showMaximizeButton = true;
			showCloseButton = true;
			showHelpButton = false;
			showSystemMenu = true;
			oState = FormWindowState.Normal;
			buttonMargin = 3;
			topResizeHeight = 4;
			// maximizedInset stays 0 unless VH.T is true; when it is, the value is MI.U(32) less
			// topResizeHeight (4).
			if (VH.T)
				maximizedInset = MI.U(32) - topResizeHeight;
		}
		public MN JD { get { return oTitleBar; } }
		public XH HD { get { return this.rh; } }
		public DJ LD { get { return this.oRegions[24]; } }
		public Margins ID
		{
			get
			{
				DJ aq = this.oRegions[24];
				// Gives the margins between the client region (slot 24) and the border. The first
				// two values are slot 24's IB and KB as they are; the last two are the border's LB
				// and MB less slot 24's.
				return new Margins(aq.IB, aq.KB, this.oBorder.LB - aq.LB, this.oBorder.MB - aq.MB);
			}
		}
		public DJ KD { get { return this.oRegions[25]; } }
		public int MD
		{
			get { return vScrollWidth; }
			// Also pushes the width to oTitleBar.GE so the scroll object uses the same value; ND
			// does the same for rh.
			set { vScrollWidth = value; oTitleBar.GE = value; }
		}
		public int ND
		{
			get { return hScrollHeight; }
			set { hScrollHeight = value; this.rh.GE = value; }
		}
		public int OD
		{
			get { return borderWidth; }
			set { borderWidth = value; }
		}
		public int OE
		{
			get { return frameOffset; }
			set { frameOffset = value; }
		}
		/// <summary>
		/// Works top-down through a running copy cj of ap: caption band, then menu band, then
		/// central frame, moving cj.KB past each band so the next one starts below it. Slots for
		/// hidden parts are not cleared and keep values from an earlier call, which is why ED
		/// checks the show flags before each slot.
		/// </summary>
		public void DD(DJ ap)
		{
			oBorder = ap;
			DJ cj = ap;
			if (showCaption)
			{
				bool per = false;
				// The extra inset for a maximized window needs a border of at least 4 and both
				// VH.T and VH.X. per records this so the caption buttons get the same offset
				// further down.
				if (oState == FormWindowState.Maximized && borderWidth >= 4 && VH.T && VH.X)
				{
					per = true;
					cj.Q(maximizedInset);
				}

				// Border strips are each borderWidth thick. Slots 6 and 7 begin at KB +
				// borderWidth + captionHeight + 1, which is below the caption band.
				oRegions[8] = new DJ(cj.IB, cj.MB - borderWidth, cj.LB, cj.MB);
				oRegions[6] = new DJ(cj.IB, cj.KB + borderWidth + captionHeight + 1, cj.IB + borderWidth, cj.MB - borderWidth);
				oRegions[7] = new DJ(cj.LB - borderWidth, cj.KB + borderWidth + captionHeight + 1, cj.LB, cj.MB - borderWidth);

				// The caption band is captionHeight + borderWidth + 1 tall from the border's KB,
				// and one less when minimized. Example: captionHeight 18 and borderWidth 4 give
				// 23.
				DJ cj2 = new DJ(cj.IB, cj.KB, cj.LB, cj.KB + captionHeight + borderWidth + 1);
				if (oState == FormWindowState.Minimized)
					cj2.MB -= 1;
				cj.KB += cj2.UB;

				// When maximized, the caption is pulled in by borderWidth at KB, IB and LB.
				if (oState == FormWindowState.Maximized)
				{
					cj2.KB += borderWidth;
					cj2.IB += borderWidth;
					cj2.LB -= borderWidth;
				}

				oRegions[0] = cj2;
				oTextRegion = cj2;

				this.oTextRegion.KB += oState != FormWindowState.Maximized ? 4 : 0;

				// Caption buttons keep oCaisson's ratio at buttonHeight - 4, and a ratio of 1.5 or
				// more adds 3. Example: with buttonHeight 20, a 16x16 oCaisson gives DJ(16, 16)
				// and a 30x20 one gives DJ(round(1.5 * 16 + 3), 16) = DJ(27, 16). PE must have a
				// nonzero height before DD runs.
				float u = (float)oCaisson.Width / (float)oCaisson.Height;
				DJ cj3;
				if (u < 1.5)
				{
					cj3 = new DJ((int)Math.Round(u * (buttonHeight - 4)), buttonHeight - 4);
				}
				else
				{
					cj3 = new DJ((int)Math.Round(u * (buttonHeight - 4) + 3), buttonHeight - 4);
				}

				// Maximized windows pass margin e + 2 to U, where e is topResizeHeight when
				// alternateMargin is set and buttonMargin otherwise. They then add borderWidth,
				// plus 1 when captionHeight differs from buttonHeight. Normal windows use
				// buttonMargin + 2 and minimized ones use 2.
				if (oState == FormWindowState.Maximized)
				{
					int e = alternateMargin ? topResizeHeight : buttonMargin;
					cj3.U(cj2.TB - cj3.TB - e - 2, e + 2);
					if (captionHeight == buttonHeight)
						cj3.U(borderWidth, 0);
					else
						cj3.U(borderWidth, 1);
				}
				else if (oState != FormWindowState.Minimized)
					cj3.U(cj2.TB - cj3.TB - buttonMargin - 2, buttonMargin + 2);
				else
					cj3.U(cj2.TB - cj3.TB - 2, 2);

				if (per)
					cj3.U(maximizedInset, maximizedInset);

				// o is the step between buttons: cj3.TB + 2. Slots fill in the order close (17),
				// maximize (16), minimize (14), help (22). Each takes cj3 as it stands, then HB
				// moves back by o and the text region's LB shrinks by o, plus 1 after the close
				// button. Slots 16 and 14 are both laid out when either button shows, so the
				// spacing does not depend on which one is hidden.
				int o = cj3.TB + 2;

				if (showCloseButton)
				{
					oRegions[17] = cj3;
					cj3.HB -= o;
					oTextRegion.LB -= o;
				}

				if (showMinimizeButton || showMaximizeButton)
				{
					oRegions[16] = cj3;
					cj3.HB -= o;
					oTextRegion.LB -= o + 1;

					oRegions[14] = cj3;
					cj3.HB -= o;
					oTextRegion.LB -= o + 1;
				}

				if (showHelpButton)
				{
					oRegions[22] = cj3;
					cj3.HB -= o;
					oTextRegion.LB -= o + 1;
				}

				oTextRegion.TB -= 2;

				// The system-menu icon sits at the left of the caption, borderWidth + 2 in, with
				// TB fixed at 16. The text starts after it plus oSelector.Left, or after the
				// border plus oSelector.Left when there is no system menu.
				if (showSystemMenu)
				{
					cj3.IB = cj2.IB + borderWidth + 2;
					cj3.TB = 16;

					this.oRegions[12] = cj3;
					this.oTextRegion.IB = cj3.LB + oSelector.Left;
				}
				else
					this.oTextRegion.IB = cj2.IB + borderWidth + oSelector.Left;
			}
			else
				cj.KB += borderWidth;

			// Buttons can push the text region's TB below zero on a narrow caption, so it is
			// clamped at 0.
			if (this.oTextRegion.TB < 0)
				this.oTextRegion.TB = 0;

			// The menu band is menuHeight tall at the current cj.KB and inset by borderWidth on
			// both sides, after which cj.KB moves below it.
			if (showMenu || showMenuButtons)
			{
				this.oMenu = new DJ(cj.IB + borderWidth, cj.KB, cj.LB - borderWidth, cj.KB + menuHeight);
				cj.KB += menuHeight;

				if (showMenuButtons)
				{
					// Menu buttons use the system menu-button size shrunk by 1 each way. They are
					// placed from the band's LB end in the order 19, 21, 15, with HB moving back
					// by width + 1 at each step. Slot 13 goes at the band's start, borderWidth + 2
					// in.
					Size oh = SystemInformation.MenuButtonSize;
					oh += new Size(-1, -1);
					DJ cj4 = new DJ(this.oMenu.LB - oh.Width - 1, this.oMenu.MB - oh.Height, oh);
					this.oRegions[19] = cj4;
					cj4.HB -= oh.Width + 1;
					this.oRegions[21] = cj4;
					cj4.HB -= oh.Width + 1;
					this.oRegions[15] = cj4;
					cj4.HB = this.oMenu.IB + borderWidth + 2;
					cj4.JB = this.oMenu.KB + 1 - 1;
					this.oRegions[13] = cj4;
				}
			}

			if (showCaption)
				oCentralFrame = new DJ(cj.IB + borderWidth, cj.KB, cj.LB - borderWidth, cj.MB - borderWidth);
			else
				oCentralFrame = new DJ(cj.IB + borderWidth, cj.KB, cj.LB - borderWidth, cj.MB - borderWidth);

			DJ cj5 = oCentralFrame;

			// A positive clientInset is passed to P as a negative value on the frame copy that
			// becomes slot 24.
			if (clientInset > 0)
				cj5.P(-clientInset, -clientInset);

			this.oRegions[24] = cj5;

			if (oTitleBar.HE && this.rh.HE)
				this.oRegions[25] = new DJ(cj5.LB - vScrollWidth, cj5.MB - hScrollHeight, cj5.LB, cj5.MB);
			else
				this.oRegions[25] = DJ.K;

			// Each visible scroll bar takes its strip out of slot 24. When both are shown, each
			// strip stops short of the shared corner so it does not overlap slot 25.
			if (oTitleBar.HE)
			{
				DJ cj6 = new DJ(cj5.LB - vScrollWidth, cj5.KB, cj5.LB, cj5.MB);
				if (this.rh.HE)
					cj6.UB -= hScrollHeight;
				oTitleBar.DD(cj6);
				this.oRegions[24].TB -= vScrollWidth;
			}

			if (this.rh.HE)
			{
				DJ cj7 = new DJ(cj5.IB, cj5.MB - hScrollHeight, cj5.LB, cj5.MB);
				if (oTitleBar.HE)
					cj7.TB -= vScrollWidth;
				this.rh.DD(cj7);
				this.oRegions[24].UB -= hScrollHeight;
			}
		}

		/// <summary>
		/// Returns a hit code for point ap; the meaning of each code is noted beside its return.
		/// Border bands are tested first, and only when borderWidth &gt; 0 and the window is not
		/// maximized. Corners come before single edges, so a point in two bands gets the corner
		/// code. Example: borderWidth 4 with ap.N 3 and ap.O 2 gives 13, because 3 &lt; 6 and 2
		/// &lt; 4.
		/// </summary>
		int IF.ED(EJ ap)
		{
			if (borderWidth > 0 && oState != FormWindowState.Maximized)
			{
				// Left and top edges
				bool flag = ap.N < borderWidth + 2;
				bool flag2 = ap.O < topResizeHeight;
				// Right and bottom edges
				bool flag3 = ap.N > oBorder.TB - borderWidth - 2;
				bool flag4 = ap.O > oBorder.UB - borderWidth - 2;
				if (flag2 && flag)
					return 13;	// Top left corner
				if (flag2 && flag3)
					return 14;	// Top right corner
				if (flag4 && flag3)
					return 17;	// Bottom right corner
				if (flag4 && flag)
					return 16;	// Bottom left corner
				if (flag)
					return 10;	// Left
				// In the top band, caption buttons win over the Top code. With useEditedButtons,
				// the rectangles set through XE, YE, ZE and AF are tested instead of the stored
				// slots, and help uses AF.
				if (flag2)
				{
					if (!useEditedButtons)
					{
						if (showCloseButton && this.oRegions[17].M(ap))
							return 20;	// Close Button
						if (showMaximizeButton && this.oRegions[16].M(ap))
							return 9;	// Maximize Button
						if (showMinimizeButton && this.oRegions[14].M(ap))
							return 8;	// Minimize Button
						if (showHelpButton && this.oRegions[22].M(ap))
							return 21;	// Help Button
						return 12;	// Top
					}
					else
					{
						if (showCloseButton && oEditedCloseButton.M(ap))
							return 20;	// Close Button
						if (showMaximizeButton && oEditedMaxButton.M(ap))
							return 9;	// Maximize Button
						if (showMinimizeButton && oEditedMinButton.M(ap))
							return 8;	// Minimize Button
						if (showHelpButton && oEditedMenu.M(ap))
							return 21;	// Help Button
						return 12;	// Top
					}
				}
				if (flag3)
					return 11;	// Right
				if (flag4)
					return 15;	// Bottom
			}
			// Outside the border bands the order is client area, caption, menu, vertical scroll
			// bar, horizontal scroll bar, then size box. A point in the menu rows but outside
			// oMenu falls through to the scroll-bar tests.
			if (this.oRegions[24].M(ap))
				return 1;	// Client Area
			else if (showCaption && this.oRegions[0].M(ap))
			{
				if (!useEditedButtons)
				{
					if (showCloseButton && this.oRegions[17].M(ap))
						return 20;	// Close Button
					if (showMaximizeButton && this.oRegions[16].M(ap))
						return 9;	// Maximize Button
					if (showMinimizeButton && this.oRegions[14].M(ap))
						return 8;	// Minimize Button
					if (showHelpButton && this.oRegions[22].M(ap))
						return 21;	// Help Button
					if (showSystemMenu && this.oRegions[12].M(ap))
						return 3;	// System Menu
					return 2;	// Title bar
				}
				else
				{
					if (showCloseButton && oEditedCloseButton.M(ap))
						return 20;	// Close Button
					if (showMaximizeButton && oEditedMaxButton.M(ap))
						return 9;	// Maximize Button
					if (showMinimizeButton && oEditedMinButton.M(ap))
						return 8;	// Minimize Button
					if (showHelpButton && oEditedMenu.M(ap))
						return 21;	// Help Button
					if (showSystemMenu && this.oRegions[12].M(ap))
						return 3;	// System Menu
					return 2;	// Title bar
				}
			}
			else if (showMenu || showMenuButtons)
			{
				if (this.oMenu.M(ap))
				{
					if (this.oRegions[15].M(ap))
						return 30;
					if (this.oRegions[21].M(ap))
						return 31;
					if (this.oRegions[19].M(ap))
						return 32;
					return 5;	// Menu
				}
			}
			if (oTitleBar.HE)
			{
				DJ cj = oTitleBar.GD;
				if (cj.M(ap))
					return 7;	// Vertical scroll bar
			}
			if (this.rh.HE)
			{
				DJ cj2 = rh.GD;
				if (cj2.M(ap))
					return 6;	// Horizontal scroll bar
			}
			if (this.oRegions[25].I)
				return 0;
			if (this.oRegions[25].M(ap))
				return 4;	// Size Box
			return 0;	// Nowhere
		}
		public DJ[] FD { get { return this.oRegions; } }
		public DJ GD { get { return oBorder; } }
		public Size PE { get { return oCaisson; } set { oCaisson = value; } }
		public int QE { get { return clientInset; } set { clientInset = value; } }
		public DJ RE { get { return oCentralFrame; } }
		public int SE { get { return menuHeight; } set { menuHeight = value; } }
		public int TE { get { return buttonHeight; } set { buttonHeight = value; } }
		public int UE { get { return captionHeight; } set { captionHeight = value; } }
		public Margins VE { get { return oSelector; } set { oSelector = value; } }
		public bool WE { get { return useEditedButtons; } set { useEditedButtons = value; } }

		public DJ XE { get { return oEditedMinButton; } set { oEditedMinButton = value; } }
		public DJ YE { get { return oEditedMaxButton; } set { oEditedMaxButton = value; } }
		public DJ ZE { get { return oEditedCloseButton; } set { oEditedCloseButton = value; } }
		public DJ AF { get { return oEditedMenu; } set {oEditedMenu = value; } }
		public DJ BF { get { return this.oRegions[0]; } }
		public DJ CF { get { return this.oMenu; } }
		public DJ DF { get { return this.oTextRegion; } }
		public DJ EF { get { return this.oRegions[14]; } }
		public DJ FF { get { return this.oRegions[16]; } }
		public DJ GF { get { return this.oRegions[17]; } }
		public DJ HF { get { return this.oRegions[22]; } }
		public DJ IF { get { return this.oRegions[12]; } }
		public DJ JF { get { return this.oRegions[15]; } }
		public DJ KF { get { return this.oRegions[21]; } }
		public DJ LF { get { return this.oRegions[19]; } }
		public DJ MF { get { return this.oRegions[13]; } }
		public DJ NF { get { return this.oRegions[6]; } }
		public DJ OF { get { return this.oRegions[7]; } }
		public DJ PF { get { return this.oRegions[8]; } }
		public bool QF { get { return showCaption; } set { showCaption = value; } }
		public bool RF { get { return showMenu; } set { showMenu = value; } }
		public bool SF { get { return showMenuButtons; } set { showMenuButtons = value; } }
		public bool TF { get { return showMinimizeButton; } set { showMinimizeButton = value; } }
		public bool UF { get { return showMaximizeButton; } set { showMaximizeButton = value; } }
		public bool VF { get { return showCloseButton; } set { showCloseButton = value; } }
		public bool WF { get { return showHelpButton; } set { showHelpButton = value; } }
		public bool XF { get { return showSystemMenu; } set { showSystemMenu = value; } }
		public FormWindowState YF { get { return oState; } set { oState = value; } }
		public bool ZF { get { return alternateMargin; } set { alternateMargin = value; } }


		public static int AG { get { return _HT_CLOSEBUTTON_WIDTH; } }	// 19;
		public static int BG { get { return 16; } }	// _HT_MAXBUTTON_WIDTH
		public static int CG { get { return _HT_CLOSEBUTTON_WIDTH; } }	// 19;
		public static int DG { get { return 3; } }	// _HT_MENUBUTTON_HORZ_SPACING
		public static int EG { get { return 4; } }	// _HT_MENUBUTTON_VERT_SPACING
		public static int FG { get { return 16; } }	// _HT_MINBUTTON_WIDTH
		public static int GG { get { return 16; } }	// _HT_MAXBUTTON_WIDTH
		public static int HG { get { return 2; } }	// _HT_BORDER_TOP
	}
}
