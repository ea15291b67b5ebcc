/*
 * Tracks windows and attaches skin objects to them as they appear. In CallWndProc mode, a hook
 * installed through MI routes message numbers 1, 2 and 272 to the create, destroy and dialog-init
 * handlers. Start hands enumCallback to CD.A, and each window reported through it is attached
 * together with its descendants. OnWindowCreated identifies managed controls through
 * Control.FromHandle and native windows by class name, asks the U manager for a skin, and stores
 * it in the WindowMap keyed by handle. OnWindowDestroyed and Detach take skins back out and
 * dispose them, and Stop clears everything. While dialogHandle is set, every native window created
 * is offered for skinning.
 */
using System;
using System.Windows.Forms;
using System.Collections;

namespace A
{
    internal sealed class WindowHookManager : IDisposable
	{		
		/// <summary>
		/// Sizes of the reused name buffers; each native call is given one less than the buffer
		/// size.
		/// </summary>
		private const int ClassNameBufferSize = 512;
	
		private const int ModuleNameBufferSize = 256;

		/// <summary>
		/// Handle-to-skin map: the single record of which windows are attached, used for duplicate
		/// checks and parent lookups.
		/// </summary>
		private WindowMap windows;

		/// <summary>
		/// Kept as a field, which holds the delegate alive for as long as the manager lives.
		/// </summary>
		private CD.UB enumCallback;

		/// <summary>
		/// Non-null while the hook is installed; Dispose and Stop uninstall only when it is set.
		/// </summary>
		private BI hook;

		private U skinManager;

		private HookMode mode;

		private DialogKind dialogKind;

		/// <summary>
		/// Handle of the current non-embedded dialog, or zero.
		/// </summary>
		private IntPtr dialogHandle;

		private char[] classNameBuffer;

		private char[] moduleNameBuffer;

		private bool disposed;

		/// <summary>
		/// Set once, by the first managed Form handled in OnWindowCreated, and never reset here.
		/// </summary>
		private bool formCreated;

		public WindowHookManager(U skinManager) : this(skinManager, HookMode.CallWndProc){}
		
		/// <summary>
		/// In CallWndProc mode the hook is installed at once, and a failed install throws. With
		/// HookMode.None, only Start's enumeration attaches windows.
		/// </summary>
		public WindowHookManager(U skinManager, HookMode mode)
		{
			this.skinManager = skinManager;
			this.mode = mode;
			this.classNameBuffer = new char[ClassNameBufferSize];
			this.moduleNameBuffer = new char[ModuleNameBufferSize];
			this.windows = new WindowMap(1553);
			this.enumCallback = new CD.UB(this.EnumWindowCallback);
			if (mode == HookMode.CallWndProc)
			{
				this.hook = new BI(this.OnHookMessage);
				if (!MI.G(this.hook))
				{
					throw new System.Exception("Unable to initialize window hook provider (CallWndProcHook)");
				}
            }
		}

		~WindowHookManager()
		{
			this.Dispose(false);
		}

		public void Dispose()
		{
			this.Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// The finalizer path (disposing false) does nothing. Managed cleanup runs once, guarded by
		/// disposed, and disposing the map also disposes every stored skin.
		/// </summary>
		internal void Dispose(bool disposing)
		{
			if (disposing && !this.disposed)
			{
				if (this.hook != null)
				{
					MI.H();
				}
				this.windows.Dispose();
				this.windows = null;
				this.skinManager = null;
				this.hook = null;
				this.enumCallback = null;
				this.disposed = true;
			}
		}

        /// <summary>
        /// Always returns true. Messages other than 1, 2 and 272 are ignored.
        /// </summary>
        public bool OnHookMessage(IntPtr hWnd, int message, IntPtr wParam, IntPtr lParam)
		{
			if (message == 1){
				this.OnWindowCreated(hWnd, wParam, lParam);
            }
            else
            {
                if (message == 2){
                    this.OnWindowDestroyed(hWnd);
                }
                else
                {
                    if (message == 272){
                        this.OnDialogInitialized(hWnd);
                    }
                }
            }
			return true;
		}

		/// <summary>
		/// Managed controls go to skinManager.NB and forms to MB with the creation arguments. A
		/// native window is considered only when its class name is non-empty. PB then chooses a
		/// skin by class name while a dialog is tracked, when the parent is already attached, or
		/// for the ComboLBox class. A non-null skin is added under the handle; Hashtable.Add throws
		/// if the handle is already present, so callers check Contains first.
		/// </summary>
		private void OnWindowCreated(IntPtr hWnd, IntPtr wParam, IntPtr lParam)
		{
			Control control = Control.FromHandle(hWnd);
			K skin = null;
			bool isForm = false;
			bool isDialog = false;
			XG args = new XG(wParam, lParam);
			if (control != null)
			{
				if (!(control is Form))
				{
					skin = this.skinManager.NB(control);
				}
                else
                {
                    isForm = true;
                    skin = this.skinManager.MB((Form)control, args);
                }
			}
			else
			{
				string className = this.GetClassName(hWnd);
				if (className.Length > 0)
				{
					// The '#' test is a cheap filter before the full comparison. Only one dialog
					// is tracked at a time: one created while dialogHandle is set falls to the PB
					// branch, and an embedded one (args.I) gets OB but does not become
					// dialogHandle.
					if (this.dialogHandle == IntPtr.Zero && className[0] == '#' && className == "#32770")
					{
						isDialog = true;
						this.dialogKind = this.GetDialogKind(hWnd, args);
						if (!args.I)
						{
							this.dialogHandle = hWnd;
						}
					}
					if (isDialog){
						skin = this.skinManager.OB(hWnd, args);
                    }
                    else if (this.dialogHandle != IntPtr.Zero)
                    {
                        skin = this.skinManager.PB(hWnd, className, args);
                    }
                    else
                    {
                        // Outside a dialog, a native window is skinned only if the handle from
                        // CD.zf is already mapped, so skinning spreads down from attached windows.
                        IntPtr parent = CD.zf(hWnd);
                        if (parent != IntPtr.Zero && this.windows.Contains(parent))
                        {
                            skin = this.skinManager.PB(hWnd, className, args);
                        }
                        else if (className == "ComboLBox")
                        {
                            skin = this.skinManager.PB(hWnd, className, args);
                        }
                    }
				}
			}
			if (skin != null)
			{
				this.windows.Add(hWnd, skin);
			}
            if (!this.formCreated)
            {
                if (isForm)
                {
                    this.formCreated = true;
                }
            }
        }

		/// <summary>
		/// Subscribes OnDialogShown to the TD skin's KD event; a handle with no TD skin is ignored.
		/// </summary>
		private void OnDialogInitialized(IntPtr hWnd)
		{
			TD dialogSkin = this.windows[hWnd] as TD;
			if (dialogSkin != null)
			{
				dialogSkin.KD += new System.EventHandler(this.OnDialogShown);
			}
		}

		/// <summary>
		/// When skin.PJ is set, the skin is released at once through QB. Otherwise a TD skin stays
		/// in the map until its P event reaches OnSkinClosed, and any other skin is released at
		/// once through RB. Destroying the tracked dialog calls SB and clears dialogHandle and
		/// dialogKind, whether or not the dialog had a skin.
		/// </summary>
		private void OnWindowDestroyed(IntPtr hWnd)
		{
			K skin = this.windows[hWnd] as K;
            if (skin != null)
            {
                if (skin.PJ != null)
                {
                    // EJ and the manager callback run before removal and Dispose, while the skin
                    // is still intact.
                    skin.EJ();
                    this.skinManager.QB(skin);
                    this.windows.Remove(hWnd);
                    skin.Dispose();
                }
                else
                {
                    if (skin is TD)
                        skin.P += new System.EventHandler(this.OnSkinClosed);
                    else
                    {
                        skin.EJ();
                        this.skinManager.RB(skin);
                        this.windows.Remove(hWnd);
                        skin.Dispose();
                    }
                }
            }

            if (hWnd == this.dialogHandle){
                this.skinManager.SB(hWnd);
                this.dialogHandle = IntPtr.Zero;
                this.dialogKind = DialogKind.None;
            }
		}

		/// <summary>
		/// Walks the managed control tree depth-first, attaching each control whose handle exists
		/// and is not yet mapped. Controls without a handle are skipped, but their children are
		/// still visited.
		/// </summary>
		internal void AttachChildren(Control parent)
		{
			Control.ControlCollection controls = parent.Controls;
			for (int i = 0; i < controls.Count; i++)
			{
				Control control = controls[i];
				if (control.IsHandleCreated && !this.windows.Contains(control.Handle))
                {
					this.Attach(control.Handle, true);
				}
				this.AttachChildren(control);
			}
		}

		/// <summary>
		/// Runs the creation path with zero wParam and lParam, so XG receives no creation data. For
		/// a combo skin (NF) with a non-zero HK, that window is attached too, non-recursively. With
		/// recursive set, it walks the handles from CD.F, starting with code 5 on hWnd and
		/// following code 2 until zero, and recurses into each. Windows already mapped are not
		/// recreated, but their descendants are still walked.
		/// </summary>
		public void Attach(IntPtr hWnd, bool recursive)
		{
			if (!this.windows.Contains(hWnd))
			{
				this.OnWindowCreated(hWnd, IntPtr.Zero, IntPtr.Zero);
				if (this.windows[hWnd] is NF)
				{
					NF comboSkin = (NF)this.windows[hWnd];
					if (comboSkin.HK != IntPtr.Zero)
					{
						this.Attach(comboSkin.HK, false);
					}
				}
			}
			if (recursive)
			{
				IntPtr child = CD.F(hWnd, 5u);
				while (child != IntPtr.Zero)
				{
					this.Attach(child, recursive);
					child = CD.F(child, 2u);
				}
			}
		}

		/// <summary>
		/// Removes the entry before disposing, detaching a combo's HK window alongside, and runs
		/// DJ(false) before Dispose. Recursion uses the same CD.F walk as Attach, and unmapped
		/// windows are still descended into.
		/// </summary>
		public void Detach(IntPtr hWnd, bool recursive)
		{
			K skin = this.windows[hWnd] as K;
			if (skin != null)
			{
				this.windows.Remove(hWnd);
				if (skin is NF)
				{
					NF comboSkin = (NF)skin;
					if (comboSkin.HK != IntPtr.Zero)
					{
						this.Detach(comboSkin.HK, false);
					}
				}
                skin.DJ(false);
				skin.Dispose();
			}
			if (recursive)
			{
				IntPtr child = CD.F(hWnd, 5u);
				while (child != IntPtr.Zero)
				{
					this.Detach(child, recursive);
					child = CD.F(child, 2u);
				}
			}
		}

		/// <summary>
		/// Enumerates existing windows through CD.A, then reinstalls the hook if Stop removed it; a
		/// failed install throws.
		/// </summary>
		public void Start()
		{
            CD.A(CD.yi(), this.enumCallback, IntPtr.Zero);
			if (this.hook == null && this.mode == HookMode.CallWndProc)
            {
				this.hook = new BI(this.OnHookMessage);
				if(!MI.G(this.hook))
                {
					throw new System.Exception("Unable to initialize window hook provider");
				}
			}
		}

		/// <summary>
		/// Uninstalls the hook, then calls DJ(false) and Dispose on every mapped skin before
		/// emptying the map, so a later Start begins from an empty map.
		/// </summary>
		public void Stop()
		{
			if (this.hook != null)
			{
				MI.H();
				this.hook = null;
			}
			ICollection skins = this.windows.Values;
			IEnumerator enumerator = skins.GetEnumerator();
			{
				while (enumerator.MoveNext())
                {
					K skin = (K)enumerator.Current;
					skin.DJ(false);
					skin.Dispose();
				}
			}
			this.windows.Clear();
		}

		/// <summary>
		/// Attaches each reported window with its descendants and always returns true.
		/// </summary>
		public bool EnumWindowCallback(IntPtr hWnd, IntPtr lParam)
		{
			this.Attach(hWnd, true);
			return true;
		}

		/// <summary>
		/// Embedded when args.I is set. Otherwise Owned when args.BB is set, upgraded to Common if
		/// the module name is COMDLG32, SHELL32 or USER32. Anything else is Standard. Example: a
		/// module file comdlg32.dll becomes "COMDLG32" after the extension is dropped and the name
		/// upper-cased, giving Common.
		/// </summary>
		private DialogKind GetDialogKind(IntPtr hWnd, XG args)
		{
			DialogKind kind = DialogKind.Standard;
			if (args.I)
			{
				kind = DialogKind.Embedded;
			}
			else if (args.BB)
			{
				kind = DialogKind.Owned;
				string moduleName = this.GetModuleName(hWnd);
				if (moduleName == "COMDLG32" || moduleName == "SHELL32" || moduleName == "USER32")
				{
					kind = DialogKind.Common;
				}
			}
			return kind;
		}

		/// <summary>
		/// Returns an empty string when J.C gives a zero instance or CD.A returns no characters. At
		/// most 255 characters are read into the shared buffer.
		/// </summary>
		private string GetModuleName(IntPtr hWnd)
		{
			string result = "";
			IntPtr instance = J.C(hWnd, -6);
			if (instance != IntPtr.Zero)
			{
				int num = CD.A(instance, this.moduleNameBuffer, 255);
				if (num > 0)
				{
					result = System.IO.Path.GetFileNameWithoutExtension(new string(this.moduleNameBuffer, 0, num)).ToUpperInvariant();
				}
			}
			return result;
		}

		/// <summary>
		/// Returns an empty string when CD.C reports zero length; OnWindowCreated treats an empty
		/// name as unknown and skips skinning.
		/// </summary>
		private string GetClassName(IntPtr hWnd)
		{
			string result = "";
			int num = CD.C(hWnd, this.classNameBuffer, 511);
			if (num > 0)
			{
				result = new string(this.classNameBuffer, 0, num);
			}
			return result;
		}

		/// <summary>
		/// Calls XJ on every mapped skin of type a among the descendants, depth-first. Unmapped
		/// windows are skipped but still descended into.
		/// </summary>
		private void RefreshChildren(IntPtr hWnd)
		{
			IntPtr child = CD.F(hWnd, 5u);
			while (child != IntPtr.Zero)
			{
				a childSkin = this.windows[child] as a;
				if (childSkin != null)
				{
					childSkin.XJ();
				}
				this.RefreshChildren(child);
				child = CD.F(child, 2u);
			}
		}

		/// <summary>
		/// Unsubscribes first, so each dialog's descendants are refreshed once, starting from the
		/// handle OJ.
		/// </summary>
		private void OnDialogShown(object sender, EventArgs e)
		{
			TD dialogSkin = (TD)sender;
			dialogSkin.KD -= new System.EventHandler(this.OnDialogShown);
			this.RefreshChildren(dialogSkin.OJ);
		}

        /// <summary>
        /// Completes the deferred release of a TD skin begun in OnWindowDestroyed: it unhooks
        /// itself, removes the map entry by OJ and disposes the skin.
        /// </summary>
        private void OnSkinClosed(object sender, System.EventArgs e)
		{
			K skin = sender as K;
			if (skin != null)
			{
				skin.P -= new System.EventHandler(this.OnSkinClosed);
				this.windows.Remove(skin.OJ);
				skin.Dispose();
			}
		}

		/// <summary>
		/// True only while a non-embedded dialog is tracked.
		/// </summary>
		public bool IsDialogActive
		{
			get
			{
				return this.dialogHandle != IntPtr.Zero;
			}
		}

		public WindowMap Windows
		{
			get
			{
				return this.windows;
			}
		}

		/// <summary>
		/// Hashtable keyed by the handle's Int32 value; on a 64-bit process, IntPtr.ToInt32 throws
		/// OverflowException for handles that do not fit in 32 bits. The indexer returns null for
		/// unknown handles, which is why callers use 'as' casts.
		/// </summary>
		internal sealed class WindowMap : ICollection, IEnumerable, IDisposable
		{
			private Hashtable table;

			private bool disposed;

			public WindowMap(int capacity)
			{
				this.table = new Hashtable(capacity);
			}

			~WindowMap()
			{
				this.Dispose(false);
			}

			public bool IsSynchronized
			{
				get
				{
					return false;
				}
			}

			public int Count
			{
				get
				{
					return this.table.Count;
				}
			}

			void ICollection.CopyTo(Array array, int index)
			{
				this.table.CopyTo(array, index);
			}

			public object SyncRoot
			{
				get
				{
					return null;
				}
			}

			IEnumerator IEnumerable.GetEnumerator()
			{
				return this.table.GetEnumerator();
			}

			public void Dispose()
			{
				this.Dispose(true);
				GC.SuppressFinalize(this);
			}

			/// <summary>
			/// Each stored value is cast to IDisposable by the foreach and disposed, then the table
			/// is dropped. Only the disposing path does work, and only once.
			/// </summary>
			internal void Dispose(bool disposing)
			{
				if (disposing && !this.disposed)
				{
					ICollection values = this.table.Values;
					foreach (IDisposable item in values)
					{
						if (item != null)
						{
							item.Dispose();
						}
					}
					this.table.Clear();
					this.table = null;
					this.disposed = true;
				}
			}

			public object this[IntPtr hWnd]
			{
				get
				{
					return this.table[hWnd.ToInt32()];
				}
			}

			public bool IsReadOnly
			{
				get
				{
					return false;
				}
			}

			/// <summary>
			/// Hashtable.Add throws ArgumentException if the handle is already present.
			/// </summary>
			public void Add(IntPtr hWnd, object skin)
			{
				this.table.Add(hWnd.ToInt32(), skin);
			}

			public void Remove(IntPtr hWnd)
			{
				this.table.Remove(hWnd.ToInt32());
			}

			public bool Contains(IntPtr hWnd)
			{
				return this.table.ContainsKey(hWnd.ToInt32());
			}

			public void Clear()
			{
				this.table.Clear();
			}

			public ICollection Keys
			{
				get
				{
					return this.table.Keys;
				}
			}

			public ICollection Values
			{
				get
				{
					return this.table.Values;
				}
			}

			public bool IsFixedSize
			{
				get
				{
					return false;
				}
			}
		}

		internal enum HookMode
		{
			None = 0,
			CallWndProc = 1
		}

		/// <summary>
		/// Result of GetDialogKind. None is the value restored once the tracked dialog is
		/// destroyed.
		/// </summary>
		internal enum DialogKind
		{
			None = 0,
			Embedded = 1,
			Owned = 2,
			Common = 3,
			Standard = 4
		}
    }
}
