/*
 * Hands out one lazily created object per YL value, cached in a 19-slot array and reached through
 * the static properties at the end. An object is a YN, whose handle comes from CD.H with the class
 * name at the enum's index, or a ZN, whose handle is computed locally; themingMode decides which.
 * A visual-style preference change recomputes themingMode and sets resetPending. The next lookup
 * then rebuilds every filled slot before answering and disposes the objects it replaces.
 */
using System;
using System.Threading;
using Microsoft.Win32;
namespace A
{
	internal sealed class AO
	{
		internal interface XN : IDisposable
		{
			YL E
			{
				get;
			}

			IntPtr F
			{
				get;
			}
		}

		internal sealed class YN : AO.XN, IDisposable
		{
			private IntPtr handle;

			private YL themeClass;

			private bool disposed;

			/// <summary>
			/// Indexed by (int)themeClass, so every YL value used must fall in 0..18, which matches
			/// ThemeCount.
			/// </summary>
			private static string[] ClassNames=new string[]
			{
				"BUTTON",
				"COMBOBOX",
				"LISTBOX",
				"HEADER",
				"LISTVIEW",
				"MENU",
				"MENUBAND",
				"PAGE",
				"PROGRESS",
				"REBAR",
				"SCROLLBAR",
				"SPIN",
				"STATUS",
				"TAB",
				"EDIT",
				"TOOLBAR",
				"TRACKBAR",
				"TREEVIEW",
				"WINDOW"
			};

			internal YN(YL themeClass)
			{
				this.themeClass=themeClass;
				this.handle=CD.H(IntPtr.Zero, YN.ClassNames[(int)themeClass]);
			}

			~YN()
			{
				this.G(false);
			}

			public void Dispose()
			{
				this.G(true);
				GC.SuppressFinalize(this);
			}

			/// <summary>
			/// The finalizer path hands a non-zero handle to CD.zj but neither clears it nor sets
			/// disposed; Dispose does this once, then zeroes the handle so later calls do nothing.
			/// </summary>
			internal void G(bool disposing)
			{
				if (!disposing)
				{
					if (this.handle!=IntPtr.Zero)
					{
						CD.zj(this.handle);
					}
				}
				else if (!this.disposed)
				{
					if (this.handle!=IntPtr.Zero)
					{
						CD.zj(this.handle);
						this.handle=IntPtr.Zero;
					}
					this.disposed=true;
				}
			}

			public YL E
			{
				get
				{
					return this.themeClass;
				}
			}

			public IntPtr F
			{
				get
				{
					return this.handle;
				}
			}
		}

		internal sealed class ZN : AO.XN, IDisposable
		{
			private IntPtr handle;

			private YL themeClass;

			private bool disposed;

			internal ZN(YL themeClass)
			{
				this.themeClass=themeClass;
				// No external call is made: the handle is 4096 plus the class's hash code, and
				// disposing only zeroes it.
				this.handle=new IntPtr(4096+themeClass.GetHashCode());
			}

			~ZN()
			{
				this.G(false);
			}

			public void Dispose()
			{
				this.G(true);
				GC.SuppressFinalize(this);
			}

			internal void G(bool disposing)
			{
				if (disposing && !this.disposed)
				{
					this.handle=IntPtr.Zero;
					this.disposed=true;
				}
			}

			public YL E
			{
				get
				{
					return this.themeClass;
				}
			}

			public IntPtr F
			{
				get
				{
					return this.handle;
				}
			}
		}

		private const int ThemeCount = 19;

		private static AO.XN[] themes;

		private static object syncRoot;

		private static bool resetPending;

		/// <summary>
		/// 1 selects YN for new entries and anything else selects ZN; it becomes 1 only when VH.S
		/// holds and CD.P returns true.
		/// </summary>
		private static int themingMode;

		static AO()
		{
			AO.syncRoot=new object();
			AO.themes=new AO.XN[ThemeCount];
			if (VH.S)
			{
				AO.themingMode=(CD.P() ? 1 : 0);
			}
			else
			{
				AO.themingMode=0;
			}
			SystemEvents.UserPreferenceChanging+=new UserPreferenceChangingEventHandler(AO.OnUserPreferenceChanging);
		}

		private static AO.XN GetTheme(YL themeClass)
		{
			// resetPending is set by OnUserPreferenceChanging and cleared here only after the
			// rebuild has run.
			if (AO.resetPending)
			{
				AO.RecreateThemes();
				AO.resetPending=false;
			}
			if (AO.themes[(int)themeClass]==null)
			{
				object obj;
				Monitor.Enter(obj=AO.syncRoot);
				try
				{
					if (AO.themingMode==1)
					{
						AO.themes[(int)themeClass]=new AO.YN(themeClass);
					}
					else
					{
						AO.themes[(int)themeClass]=new AO.ZN(themeClass);
					}
				}
				finally
				{
					Monitor.Exit(obj);
				}
			}
			return AO.themes[(int)themeClass];
		}

		private static void RecreateThemes()
		{
			object obj;
			Monitor.Enter(obj=AO.syncRoot);
			try
			{
				for (int i=0; i<AO.themes.Length; i++)
				{
					// Empty slots stay empty; each filled one gets a replacement of the current
					// mode with the same YL as before.
					AO.XN theme=AO.themes[i];
					if (theme!=null)
					{
						if (AO.themingMode==1)
						{
							AO.themes[i]=new AO.YN(theme.E);
						}
						else
						{
							AO.themes[i]=new AO.ZN(theme.E);
						}
						// The slot already holds the replacement by the time the old object is
						// disposed.
						theme.Dispose();
					}
				}
			}
			finally
			{
				Monitor.Exit(obj);
			}
		}

		private static void OnUserPreferenceChanging(object sender, UserPreferenceChangingEventArgs e)
		{
			// Other categories are ignored; without VH.S themingMode keeps its value, yet the
			// rebuild is still scheduled.
			if (e.Category==UserPreferenceCategory.VisualStyle)
			{
				if (VH.S)
				{
					AO.themingMode=(CD.P() ? 1 : 0);
				}
				AO.resetPending=true;
			}
		}

		/// <summary>
		/// This property and every one below it return GetTheme for one YL value, A through S in
		/// order.
		/// </summary>
		public static AO.XN I
		{
			get
			{
				return AO.GetTheme(YL.A);
			}
		}

		public static AO.XN J
		{
			get
			{
				return AO.GetTheme(YL.B);
			}
		}

		public static AO.XN K
		{
			get
			{
				return AO.GetTheme(YL.C);
			}
		}

		public static AO.XN L
		{
			get
			{
				return AO.GetTheme(YL.D);
			}
		}

		public static AO.XN M
		{
			get
			{
				return AO.GetTheme(YL.E);
			}
		}

		public static AO.XN N
		{
			get
			{
				return AO.GetTheme(YL.F);
			}
		}

		public static AO.XN O
		{
			get
			{
				return AO.GetTheme(YL.G);
			}
		}

		public static AO.XN P
		{
			get
			{
				return AO.GetTheme(YL.H);
			}
		}

		public static AO.XN Q
		{
			get
			{
				return AO.GetTheme(YL.I);
			}
		}

		public static AO.XN R
		{
			get
			{
				return AO.GetTheme(YL.J);
			}
		}

		public static AO.XN S
		{
			get
			{
				return AO.GetTheme(YL.K);
			}
		}

		public static AO.XN T
		{
			get
			{
				return AO.GetTheme(YL.L);
			}
		}

		public static AO.XN U
		{
			get
			{
				return AO.GetTheme(YL.M);
			}
		}

		public static AO.XN V
		{
			get
			{
				return AO.GetTheme(YL.N);
			}
		}

		public static AO.XN W
		{
			get
			{
				return AO.GetTheme(YL.O);
			}
		}

		public static AO.XN X
		{
			get
			{
				return AO.GetTheme(YL.P);
			}
		}

		public static AO.XN Y
		{
			get
			{
				return AO.GetTheme(YL.Q);
			}
		}

		public static AO.XN Z
		{
			get
			{
				return AO.GetTheme(YL.R);
			}
		}

		public static AO.XN AB
		{
			get
			{
				return AO.GetTheme(YL.S);
			}
		}
	}
}
