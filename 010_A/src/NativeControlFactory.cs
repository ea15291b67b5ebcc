/*
 * Chooses a skin object for a native window from its window class name. CreateWindowSkin looks the
 * name up case-insensitively in classMap and switches on the HN kind, refining some choices with
 * flags carried in XG. CreateDialogSkin builds the dialog skin directly, with no lookup. The map
 * is built once in the static constructor and is not changed by the code here. An unknown class
 * name, a kind with no case, or a failed guard yields null.
 */
using System;
using System.Collections.Generic;

namespace A
{
    internal sealed class NativeControlFactory
	{
		/// <summary>
		/// Window class name to kind, compared case-insensitively.
		/// </summary>
		private static readonly Dictionary<string, HN> classMap;

		private static readonly object syncRoot = new object();

		/// <summary>
		/// Class names as the system reports them; CreateClassMap is their only reader in this
		/// file.
		/// </summary>
		private static readonly string ButtonClass = "Button";

		private static readonly string ComboBoxClass = "ComboBox";

		private static readonly string ComboBoxExClass = "ComboBoxEx32";

		private static readonly string ComboListBoxClass = "ComboLBox";

		private static readonly string EditClass = "Edit";

		private static readonly string ListBoxClass = "ListBox";

		private static readonly string MdiClientClass = "MDIClient";

		private static readonly string ScrollBarClass = "ScrollBar";

		private static readonly string StaticClass = "Static";

		private static readonly string HeaderClass = "SysHeader32";

		private static readonly string ListViewClass = "SysListView32";

		private static readonly string TreeViewClass = "SysTreeView32";

		private static readonly string TabControlClass = "SysTabControl32";

		private static readonly string ToolbarClass = "ToolbarWindow32";

		private static readonly string RebarClass = "ReBarWindow32";

		private static readonly string StatusBarClass = "msctls_statusbar32";

		private static readonly string TrackBarClass = "msctls_trackbar32";

		private static readonly string UpDownClass = "msctls_updown32";

		private static readonly string ProgressClass = "msctls_progress32";

		private static readonly string MonthCalendarClass = "SysMonthCal32";

		private static readonly string TravelBandClass = "TravelBand";

		private static readonly string AddressBandClass = "Address Band Root";

		private static readonly string SearchBandClass = "UniversalSearchBand";

		private static readonly string UpBandClass = "UpBand";

		private static readonly string SysLinkClass = "SysLink";

		private static readonly string WiaTextClass = "WiaTextControl";

		private static readonly string ViewControlClass = "ViewControlClass";

		private static readonly string DialogClass = "#32770";

		private static readonly string MenuClass = "#32768";

		static NativeControlFactory()
		{
			NativeControlFactory.classMap = NativeControlFactory.CreateClassMap();
		}

		/// <summary>
		/// Always returns a new IM over the handle, with no class lookup.
		/// </summary>
		public static K CreateDialogSkin(IntPtr hWnd, XG args)
		{
			return new IM(hWnd, args);
		}

		/// <summary>
		/// Returns null when the class is unknown, when the kind has no case (HN.T from MDIClient,
		/// HN.O, HN.K), or when a guard below fails.
		/// </summary>
		public static a CreateWindowSkin(IntPtr hWnd, string className, XG args)
		{
			a skin = null;
			HN kind;
			if (NativeControlFactory.classMap.TryGetValue(className, out kind))
			{
				switch (kind)
				{
					case HN.B:
						// The low four bits of args.D pick one of five button skins. Values 8, 10
						// and 12 to 15 match no case and leave skin null. Example: D = 0x53 masks
						// to 3, which yields YH.
						switch (args.D & 15)
						{
							case 0:
							case 1:
								skin = new WN(hWnd);
								break;
							case 2:
							case 3:
							case 5:
							case 6:
								skin = new YH(hWnd);
								break;
							case 4:
							case 9:
								skin = new GM(hWnd);
								break;
							case 7:
								skin = new YD(hWnd);
								break;
							case 11:
								skin = new VJ(hWnd);
								break;
						}
						break;
					case HN.C:
						skin = new LF(hWnd);
						break;
					case HN.H:
						skin = new RH(hWnd);
						break;
					case HN.E:
						skin = new OF(hWnd);
						break;
					case HN.F:
						skin = new CJ(hWnd);
						break;
					case HN.G:
						skin = new NJ(hWnd);
						break;
					case HN.A:
						skin = new QN(hWnd);
						break;
					case HN.BB:
						skin = new MJ(hWnd);
						break;
					case HN.S:
						// Scroll-bar windows are skinned only when args.D has a bit in mask 24
						// set, that is 8 or 16.
						if ((args.D & 24) == 0)
						{
							break;
						}
						skin = new WD(hWnd);
						break;
					case HN.J:
						skin = new Q(hWnd);
						break;
					case HN.L:
						skin = new DM(hWnd);
						break;
					case HN.N:
						skin = new FD(hWnd);
						break;
					case HN.M:
						skin = new FM(hWnd);
						break;
					case HN.I:
						skin = new JF(hWnd);
						break;
					case HN.P:
						skin = new QH(hWnd);
						break;
					case HN.Q:
						skin = new ED(hWnd);
						break;
					case HN.R:
						skin = new BJ(hWnd);
						break;
					case HN.CB:
						skin = new PH(hWnd);
						break;
					case HN.U:
						skin = new HB(hWnd);
						break;
					case HN.X:
						// The band kinds X, Y and Z depend on the static flag VH.V. HN.W does not,
						// so TravelBand is skinned either way.
						if (!VH.V)
						{
							break;
						}
						skin = new QI(hWnd);
						break;
					case HN.Y:
						if (!VH.V)
						{
							break;
						}
						skin = new QI(hWnd);
						break;
					case HN.Z:
						if (!VH.V)
						{
							break;
						}
						skin = new YM(hWnd);
						break;
					case HN.W:
						skin = new QI(hWnd);
						break;
					case HN.AB:
						skin = new RD(hWnd);
						break;
					case HN.V:
						// With args.I set the window gets UD; otherwise it gets IM, the same type
						// CreateDialogSkin returns.
						if (args.I)
						{
							skin = new UD(hWnd);
						}
						else
						{
							skin = new IM(hWnd);
						}
						break;
				}
			}
			return skin;
		}

		/// <summary>
		/// SysLink and WiaTextControl share HN.BB and therefore the MJ skin. Because the comparer
		/// ignores case, "edit" and "Edit" hit the same entry.
		/// </summary>
		private static Dictionary<string, HN> CreateClassMap()
		{
			return new Dictionary<string, HN>(StringComparer.OrdinalIgnoreCase)
			{
				{ NativeControlFactory.ButtonClass, HN.B },
				{ NativeControlFactory.ComboBoxClass, HN.E },
				{ NativeControlFactory.ComboBoxExClass, HN.F },
				{ NativeControlFactory.EditClass, HN.C },
				{ NativeControlFactory.ListBoxClass, HN.H },
				{ NativeControlFactory.ComboListBoxClass, HN.G },
				{ NativeControlFactory.MdiClientClass, HN.T },
				{ NativeControlFactory.ScrollBarClass, HN.S },
				{ NativeControlFactory.StaticClass, HN.A },
				{ NativeControlFactory.HeaderClass, HN.R },
				{ NativeControlFactory.ListViewClass, HN.P },
				{ NativeControlFactory.TreeViewClass, HN.Q },
				{ NativeControlFactory.TabControlClass, HN.J },
				{ NativeControlFactory.ToolbarClass, HN.N },
				{ NativeControlFactory.RebarClass, HN.M },
				{ NativeControlFactory.StatusBarClass, HN.O },
				{ NativeControlFactory.TrackBarClass, HN.L },
				{ NativeControlFactory.UpDownClass, HN.I },
				{ NativeControlFactory.ProgressClass, HN.K },
				{ NativeControlFactory.MonthCalendarClass, HN.U },
				{ NativeControlFactory.TravelBandClass, HN.W },
				{ NativeControlFactory.AddressBandClass, HN.X },
				{ NativeControlFactory.SearchBandClass, HN.Y },
				{ NativeControlFactory.UpBandClass, HN.Z },
				{ NativeControlFactory.SysLinkClass, HN.BB },
				{ NativeControlFactory.WiaTextClass, HN.BB },
				{ NativeControlFactory.ViewControlClass, HN.AB },
				{ NativeControlFactory.DialogClass, HN.V },
				{ NativeControlFactory.MenuClass, HN.CB }
			};
		}

		/// <summary>
		/// Returns the live map, so changes made through it affect later CreateWindowSkin lookups.
		/// </summary>
		public static Dictionary<string, HN> ClassMap
		{
			get
			{
				return NativeControlFactory.classMap;
			}
		}
	}
}
