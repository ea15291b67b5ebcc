/*
 * Maps managed controls to skin objects. CreateControlSkin asks GetControlKind for a BN kind and
 * switches on it to construct the matching skin wrapper, while CreateFormSkin handles forms
 * separately. GetControlKind resolves a type in three steps: first by exact Type in typeMap, then
 * by full-name string in typeNameMap, and finally by walking the base-type chain up to Control.
 * Exclusion comes from the prefix tests in IsExcluded and from names added at run time through
 * ExcludeType, and RegisterType adds name mappings. All state is static and built once in the
 * static constructor. The c1Detected flag that IsExcluded sets changes how scroll bars are
 * handled.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;

namespace A
{
    internal sealed class ControlFactory
	{
        /// <summary>
        /// Prefixes tested by IsExcluded with a case-insensitive StartsWith; a full type name that
        /// reaches one of these tests and matches is treated as excluded.
        /// </summary>
        private const string C1Prefix = "C1.Win.";

        private const string XceedPrefix = "Xceed.";

        private const string SyncfusionPrefix = "Syncfusion.Windows.Forms";

        /// <summary>
        /// Full type names below are matched as strings in typeNameMap, so these types can be
        /// recognized without being referenced as Type objects.
        /// </summary>
        private const string C1FlexGrid = "C1.Win.C1FlexGrid.C1FlexGrid";

        private const string C1FlexGridClassic = "C1.Win.C1FlexGrid.Classic.C1FlexGridClassic";

        private const string C1TrueDBGrid = "C1.Win.C1TrueDBGrid.C1TrueDBGrid";

        private const string C1TextBox = "C1.Win.C1Input.C1TextBox";

        private const string C1DateEdit = "C1.Win.C1Input.C1DateEdit";

        private const string C1NumericEdit = "C1.Win.C1Input.C1NumericEdit";

        private const string C1CommandDock = "C1.Win.C1Command.C1CommandDock";

        private const string C1DockingTabPage = "C1.Win.C1Command.C1DockingTabPage";

        private const string C1NavBarPanel = "C1.Win.C1Command.C1NavBarPanel";

        private const string C1OutPage = "C1.Win.C1Command.C1OutPage";

        private const string C1ToolBar = "C1.Win.C1Command.C1ToolBar";

        private const string C1InputPanel = "C1.Win.C1InputPanel.C1InputPanel";

        private const string SalLine = "PPJ.Runtime.Windows.SalLine";

        private const string SalFrame = "PPJ.Runtime.Windows.SalFrame";

        private const string ReportViewer = "Microsoft.Reporting.WinForms.ReportViewer";

        /// <summary>
        /// A nested type, so its full name joins the outer and inner class with '+', the form
        /// Type.FullName reports for nested types.
        /// </summary>
        private const string UpDownButtons = "System.Windows.Forms.UpDownBase+UpDownButtons";

        private const string CrystalReportViewer = "CrystalDecisions.Windows.Forms.CrystalReportViewer";

		/// <summary>
		/// Exact Type to kind; GetControlKind consults it first and again at each step of its
		/// base-type walk.
		/// </summary>
		private static Dictionary<Type, BN> typeMap;

		/// <summary>
		/// Case-insensitive full-name map; RegisterType adds to it and ExcludeType removes from it.
		/// </summary>
		private static Dictionary<string, BN> typeNameMap;

		/// <summary>
		/// Null until the first ExcludeType call, so every reader null-checks it. Only the keys
		/// matter; the stored value is always BN.A.
		/// </summary>
		private static Dictionary<string, BN> excludedTypes;

		/// <summary>
		/// IsExcluded sets this each time it sees a name beginning with exactly "C1": true when the
		/// name carries C1Prefix, false otherwise. It therefore reflects the most recent such name,
		/// and CreateControlSkin reads it to skip both scroll-bar kinds.
		/// </summary>
		private static bool c1Detected;

		/// <summary>
		/// Lock taken by ExcludeType and RegisterType around their dictionary changes.
		/// </summary>
		private static readonly object syncRoot = new object();

        /// <summary>
        /// Builds both lookup maps once, before any static member runs, so GetControlKind can
        /// assume they are non-null.
        /// </summary>
        static ControlFactory()
		{
			ControlFactory.typeMap = ControlFactory.CreateTypeMap();
			ControlFactory.typeNameMap = ControlFactory.CreateTypeNameMap();
		}

        public ControlFactory()
		{
		}

		/// <summary>
		/// Returns null when the form's full type name is excluded, either by prefix or through
		/// ExcludeType; otherwise returns a new TH. The IsExcluded call may also update c1Detected.
		/// </summary>
		public static TH CreateFormSkin(Form form, XG args)
		{
			string typeName = form.GetType().FullName;
			if (ControlFactory.IsExcluded(typeName))
			{
				return null;
			}
			return new TH(form, args);
		}

		/// <summary>
		/// Returns null for BN.A, for any kind with no case here (such as BN.C from Form or BN.Q
		/// from PictureBox), and when a guarded case declines. Each cast assumes the control really
		/// is the type its kind implies. A kind added through RegisterType for a mismatched type
		/// makes the cast throw InvalidCastException.
		/// </summary>
		public static L CreateControlSkin(Control control)
		{
			Type controlType = control.GetType();
			L skin = null;
			BN kind = ControlFactory.GetControlKind(controlType);

			if (kind != BN.A)
			{
				switch (kind)
				{
					case BN.D:
						skin = new IB((Label)control);
						break;
					case BN.E:
						skin = new T((LinkLabel)control);
						break;
					case BN.F:
						skin = new WJ((Button)control);
						break;
					case BN.G:
						skin = new RN((CheckBox)control);
						break;
					case BN.H:
						skin = new HG((RadioButton)control);
						break;
					case BN.I:
						skin = new VN((GroupBox)control);
						break;
					case BN.M:
						skin = new NF((ComboBox)control);
						break;
					case BN.O:
						skin = new AN((ListBox)control);
						break;
					case BN.P:
						skin = new AN((ListBox)control);
						break;
					case BN.J:
						skin = new EM((TextBoxBase)control);
						break;
					case BN.K:
						skin = new EM((TextBoxBase)control);
						break;
					case BN.L:
						skin = new GG((RichTextBox)control);
						break;
					// While c1Detected is set, scroll bars are left unskinned; the horizontal case
					// below does the same.
					case BN.HB:
						if (ControlFactory.c1Detected)
						{
							break;
						}
						skin = new d((VScrollBar)control);
						break;
					case BN.GB:
						if (ControlFactory.c1Detected)
						{
							break;
						}
						skin = new KF((HScrollBar)control);
						break;
					case BN.R:
						skin = new AJ((Panel)control);
						break;
					case BN.V:
						skin = new ZM((TabControl)control);
						break;
					case BN.W:
						skin = new PN((TabPage)control);
						break;
					case BN.S:
						skin = new ON((UpDownBase)control);
						break;
					// This kind is reachable only through the UpDownButtons name string, and the
					// control is passed uncast.
					case BN.U:
						skin = new NH(control);
						break;
					case BN.Y:
						skin = new IG((ProgressBar)control);
						break;
					case BN.BB:
						skin = new VD((StatusBar)control);
						break;
					case BN.DB:
						skin = new GD((ListView)control);
						break;
					case BN.EB:
						skin = new VI((TreeView)control);
						break;
					case BN.AB:
						skin = new M((ToolBar)control);
						break;
					case BN.Z:
						skin = new UN((TrackBar)control);
						break;
					case BN.JB:
						skin = new GO((MdiClient)control);
						break;
					case BN.IB:
						skin = new FO((Splitter)control);
						break;
					case BN.X:
						skin = new SD((UserControl)control);
						break;
					case BN.CB:
						skin = new GB((ToolStrip)control);
						break;
					case BN.NB:
						skin = new GB((BindingNavigator)control);
						break;
					case BN.FB:
						skin = new KB((DateTimePicker)control);
						break;
					case BN.KB:
						skin = new MF((DataGrid)control);
						break;
					case BN.LB:
						skin = new UH((DataGridView)control);
						break;
					case BN.MB:
						skin = new XD((PropertyGrid)control);
						break;
					case BN.OB:
						skin = new RI((PrintPreviewControl)control);
						break;
					case BN.PB:
						skin = new OB(control);
						break;
					case BN.QB:
						skin = new OB(control);
						break;
					case BN.UB:
						skin = new KJ(control);
						break;
					case BN.VB:
						skin = new JG(control);
						break;
					case BN.SB:
						skin = new LJ(control);
						break;
					// BN.RB is reached by full name only, so the control is checked to derive from
					// TextBox before the cast; otherwise no skin is made.
					case BN.RB:
						if (!(control is TextBox))
						{
							break;
						}
						skin = new HO((TextBox)control);
						break;
					case BN.WB:
						skin = new UI(control);
						break;
				}
			}
			return skin;
		}

		/// <summary>
		/// Lookup order is: exact Type in typeMap (still honoring excludedTypes), then full name in
		/// typeNameMap, then each base type up to Control in typeMap, after which IsExcluded can
		/// still force BN.A. For an unlisted subclass of LinkLabel, the walk checks LinkLabel first
		/// and stops with BN.E before reaching Label's BN.D. The type must derive from Control;
		/// otherwise the walk passes the top of the hierarchy and hands TryGetValue a null key,
		/// which throws.
		/// </summary>
		public static BN GetControlKind(Type type)
		{
			BN kind;
			if (!ControlFactory.typeMap.TryGetValue(type, out kind))
			{
				// A name hit returns without an exclusion check. ExcludeType removes names from
				// this map, which keeps excluded names from resolving here.
				if (!ControlFactory.typeNameMap.TryGetValue(type.FullName, out kind))
				{
					Type baseType = type;
					// The loop steps up before looking, so the type itself is not checked again.
					// If no ancestor matches, kind keeps the default value left by the last failed
					// TryGetValue.
					while (baseType != typeof(Control))
					{
						baseType = baseType.BaseType;
						if (ControlFactory.typeMap.TryGetValue(baseType, out kind))
						{
							break;
						}
					}
					// Exclusion is tested against the original type's name, not the ancestor's, so
					// an excluded subclass of Button still returns BN.A.
					if (ControlFactory.IsExcluded(type.FullName))
					{
						return BN.A;
					}
				}
			}
			else if (ControlFactory.excludedTypes != null && ControlFactory.excludedTypes.ContainsKey(type.FullName))
			{
				return BN.A;
			}
			return kind;
		}

		/// <summary>
		/// Names are compared case-insensitively, and excluding the same name twice just overwrites
		/// the entry. Removing the name from typeNameMap stops GetControlKind's name lookup from
		/// resolving it; types held in typeMap are caught by the excludedTypes check instead.
		/// </summary>
		public static void ExcludeType(string typeName)
		{
			lock (ControlFactory.syncRoot)
			{
				if (ControlFactory.excludedTypes == null){
					ControlFactory.excludedTypes = new Dictionary<string, BN>(StringComparer.OrdinalIgnoreCase);
                }
				ControlFactory.excludedTypes[typeName] = BN.A;
				if (ControlFactory.typeNameMap.ContainsKey(typeName)){
					ControlFactory.typeNameMap.Remove(typeName);
                }
			}
		}

		/// <summary>
		/// The first registration for a full name wins. Later calls, and calls for names already in
		/// the built-in name list, change nothing. Because GetControlKind consults typeMap first, a
		/// registration cannot override a type listed there.
		/// </summary>
		public static void RegisterType(Type type, BN kind)
		{
			lock (ControlFactory.syncRoot)
			{
				if (!ControlFactory.typeNameMap.ContainsKey(type.FullName)){
					ControlFactory.typeNameMap[type.FullName] = kind;
                }
			}
		}

		/// <summary>
		/// A cheap character test picks at most one prefix to check. The pre-checks are
		/// case-sensitive, so only names beginning with exactly "C1", "Xce" or "Sync" reach the
		/// case-insensitive StartsWith. A name that takes one of these branches returns that result
		/// without consulting excludedTypes. Example: "C1.Win.C1FlexGrid.C1FlexGrid" sets
		/// c1Detected to true and returns true. A null name throws at Length.
		/// </summary>
		public static bool IsExcluded(string typeName)
		{
			int length = typeName.Length;

            if (length > 1 && typeName[0] == 'C' && typeName[1] == '1'){
				ControlFactory.c1Detected = typeName.StartsWith(ControlFactory.C1Prefix, StringComparison.OrdinalIgnoreCase);
				return ControlFactory.c1Detected;
			}

            if (length > 2 && typeName[0] == 'X' && typeName[1] == 'c' && typeName[2] == 'e')
				return typeName.StartsWith(ControlFactory.XceedPrefix, StringComparison.OrdinalIgnoreCase);
            
            if (length > 3 && typeName[0] == 'S' && typeName[1] == 'y' && typeName[2] == 'n' && typeName[3] == 'c')
                return typeName.StartsWith(ControlFactory.SyncfusionPrefix, StringComparison.OrdinalIgnoreCase);

			if (ControlFactory.excludedTypes != null && ControlFactory.excludedTypes.ContainsKey(typeName))
				return true;
			
			return false;
		}

        /// <summary>
        /// True for any kind other than BN.A, including kinds such as BN.C or BN.Q for which
        /// CreateControlSkin builds nothing.
        /// </summary>
        public static bool IsSupported(Type type)
        {
            BN kind = ControlFactory.GetControlKind(type);
            return kind != BN.A;
        }

		/// <summary>
		/// Entries key on exact types. Several types share one kind, and so one skin class: the
		/// list-box, text-box, panel, up-down and tool-strip families. Unlisted derived types
		/// resolve through the base-type walk.
		/// </summary>
		private static Dictionary<Type, BN> CreateTypeMap()
		{
			Dictionary<Type, BN> dictionary = new Dictionary<Type, BN>
			{
				{
                    typeof(Label), 
                    BN.D
				},
				{
                    typeof(LinkLabel), 
                    BN.E
				},
				{
                    typeof(Button), 
                    BN.F
				},
				{
                    typeof(RadioButton), 
                    BN.H
				},
				{
                    typeof(CheckBox),
                    BN.G
				},
				{
                    typeof(GroupBox), 
                    BN.I
				},
				{
                    typeof(ComboBox), 
                    BN.M
				},
				{
                    typeof(TextBox), 
                    BN.J
				},
				{
                    typeof(RichTextBox), 
                    BN.L
				},
				{
                    typeof(ListBox), 
                    BN.O
				},
				{
                    typeof(CheckedListBox), 
                    BN.O
				},
				{
                    typeof(Panel), 
                    BN.R
				},
				{
                    typeof(PictureBox), 
                    BN.Q
				},
				{
                    typeof(VScrollBar), 
                    BN.HB
				},
				{
                    typeof(HScrollBar), 
                    BN.GB
				},
				{
                    typeof(MdiClient), 
                    BN.JB
				},
				{
                    typeof(ListView), 
                    BN.DB
				},
				{
                    typeof(TreeView), 
                    BN.EB
				},
				{
                    typeof(TabControl), 
                    BN.V
				},
				{
                    typeof(TabPage), 
                    BN.W
				},
				{
                    typeof(ToolBar), 
                    BN.AB
				},
				{
                    typeof(StatusBar), 
                    BN.BB
				},
				{
                    typeof(TrackBar), 
                    BN.Z
				},
				{
                    typeof(NumericUpDown), 
                    BN.S
				},
				{
                    typeof(DomainUpDown), 
                    BN.S
				},
				{
                    typeof(ProgressBar), 
                    BN.Y
				},
				{
                    typeof(UserControl), 
                    BN.X
				},
				{
                    typeof(Splitter), 
                    BN.IB
				},
				{
                    typeof(Form), 
                    BN.C
				},
				{
                    typeof(DataGrid), 
                    BN.KB
				},
				{
                    typeof(DataGridView), 
                    BN.LB
				},
				{
                    typeof(BindingNavigator), 
                    BN.NB
				},
				{
                    typeof(PropertyGrid), 
                    BN.MB
				},
				{
                    typeof(MaskedTextBox), 
                    BN.J
				},
				{
                    typeof(FlowLayoutPanel), 
                    BN.R
				},
				{
                    typeof(TableLayoutPanel), 
                    BN.R
				},
				{
                    typeof(SplitterPanel), 
                    BN.R
				},
				{
                    typeof(ToolStrip), 
                    BN.CB
				},
				{
                    typeof(DateTimePicker), 
                    BN.FB
				},
				{
                    typeof(StatusStrip), 
                    BN.CB
				},
				{
                    typeof(MenuStrip), 
                    BN.CB
				},
				{
                    typeof(ContextMenuStrip), 
                    BN.CB
				},
				{
                    typeof(ToolStripDropDownMenu), 
                    BN.CB
				},
				{
                    typeof(PrintPreviewControl), 
                    BN.OB
				}
			};
			return dictionary;
		}

        /// <summary>
        /// Uses the same case-insensitive comparer as excludedTypes, so ExcludeType removes entries
        /// whatever the casing of the name it is given.
        /// </summary>
        private static Dictionary<string, BN> CreateTypeNameMap()
        {
            return new Dictionary<string, BN>(StringComparer.OrdinalIgnoreCase)
            {
                {
                    ControlFactory.C1TextBox,
                    BN.RB
                },
                {
                    ControlFactory.C1NumericEdit,
                    BN.RB
                },
                {
                    ControlFactory.C1DateEdit,
                    BN.RB
                },
                {
                    ControlFactory.UpDownButtons,
                    BN.U
                },
                {
                    ControlFactory.ReportViewer,
                    BN.PB
                },
                {
                    ControlFactory.CrystalReportViewer,
                    BN.QB
                },
                {
                    ControlFactory.C1CommandDock,
                    BN.SB
                },
                {
                    ControlFactory.C1DockingTabPage,
                    BN.SB
                },
                {
                    ControlFactory.C1InputPanel,
                    BN.SB
                },
                {
                    ControlFactory.C1NavBarPanel,
                    BN.SB
                },
                {
                    ControlFactory.C1OutPage,
                    BN.SB
                },
                {
                    ControlFactory.C1ToolBar,
                    BN.SB
                },
                {
                    ControlFactory.C1FlexGrid,
                    BN.WB
                },
                {
                    ControlFactory.C1FlexGridClassic,
                    BN.WB
                },
                {
                    ControlFactory.C1TrueDBGrid,
                    BN.WB
                }
            };
        }

        /// <summary>
        /// Exposes the live dictionary; edits made through it change lookups directly and take no
        /// lock.
        /// </summary>
        public static Dictionary<Type, BN> TypeMap
		{
			get
			{
				return ControlFactory.typeMap;
			}
		}

		/// <summary>
		/// Null until ExcludeType has run once.
		/// </summary>
		public static Dictionary<string, BN> ExcludedTypes
		{
			get
			{
				return ControlFactory.excludedTypes;
			}
		}
    }
}
