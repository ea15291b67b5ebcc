using System;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Base of the skins of native windows (windows without a managed control), known by their
    /// handle. The window is subclassed once the skin is given its skin object (GJ); every
    /// message then goes through QJ as an N, and PL hands one on to the window's own procedure.
    /// The readable names (WindowProcessor, NativeControl) are the same base: ProcessMessage
    /// comes before QJ and DefaultWndProc after it, VisualProperties and NcStyle are GJ,
    /// DisposeVariables and OnPreFreeLibrary are RJ, OnAfterSkinChanged and OnAttachedToNC
    /// follow UJ, OnBeforeSkinChanged follows VJ.
    /// </summary>
    internal abstract class a : NativeWindow, K
    {
        private const int WM_NCDESTROY = 0x82;

        private readonly IntPtr window;
        private object skin;
        private bool enabled = true;
        private bool mode;
        private bool disposed;

        /// <summary>A window message: A the window, B lParam, C wParam, D the result, ac the message number.</summary>
        internal struct N
        {
            public IntPtr A;
            public IntPtr B;
            public IntPtr C;
            public IntPtr D;
            public int ac;

            // Readable names of the same message (NativeMessage).
            public IntPtr HWnd => this.A;
            public int Msg => this.ac;
            public IntPtr WParam => this.C;
            public IntPtr LParam => this.B;
            public IntPtr Result
            {
                get => this.D;
                set => this.D = value;
            }
        }

        /// <summary>What the mouse has captured (used as flags).</summary>
        [Flags]
        internal enum O
        {
            A = 1,
            B = 2
        }

        protected a(IntPtr window)
        {
            this.window = window;
        }

        /// <summary>Raised when the window is destroyed.</summary>
        public event EventHandler P;

        void K.DJ(bool value)
        {
            this.enabled = value;
            if (value)
            {
                this.Start();
            }
            else
            {
                this.EJ();
            }
        }

        /// <summary>Gives the window back to its own procedure.</summary>
        public virtual void EJ()
        {
            if (base.Handle != IntPtr.Zero)
            {
                IntPtr handle = base.Handle;
                this.VJ(handle);
                this.ReleaseHandle();
            }
        }

        /// <summary>The skin changed: everything is drawn again.</summary>
        public virtual void FJ()
        {
            this.RM();
        }

        /// <summary>The skin object; setting it starts the skinning.</summary>
        public virtual object GJ
        {
            get => this.VisualProperties;
            set => this.VisualProperties = value;
        }

        public virtual object VisualProperties
        {
            get => this.NcStyle;
            set => this.NcStyle = value;
        }

        public virtual object NcStyle
        {
            get => this.skin;
            set
            {
                this.skin = value;
                if (base.Handle == IntPtr.Zero)
                {
                    this.Start();
                }
                else
                {
                    this.FJ();
                }
            }
        }

        public bool HJ => this.skin != null && this.enabled && !this.disposed;

        public virtual bool IJ => false;

        public virtual bool JJ => false;

        public bool KJ => this.disposed;

        public virtual bool LJ => false;

        public bool MJ
        {
            get => this.mode;
            set => this.mode = value;
        }

        /// <summary>The window is subclassed.</summary>
        public bool NJ => base.Handle != IntPtr.Zero;

        /// <summary>The window's handle (also before it is subclassed).</summary>
        public IntPtr OJ => this.window;

        public Control PJ => null;

        public void Dispose()
        {
            this.RJ(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>Every message of the window; the default hands it on.</summary>
        protected virtual void QJ(ref N message)
        {
            TelsaNex.Win.Message m = message;
            this.DefaultWndProc(ref m);
            message = m;
        }

        /// <summary>Every message that QJ hands on; the default hands it on to the window.</summary>
        protected virtual void DefaultWndProc(ref TelsaNex.Win.Message m)
        {
            N message = m;
            this.PL(ref message);
            m = message;
        }

        /// <summary>Every message of the window, before QJ.</summary>
        protected virtual void ProcessMessage(ref N message)
        {
            this.QJ(ref message);
        }

        /// <summary>Hands a message on to the window's own procedure.</summary>
        protected void PL(ref N message)
        {
            Message m = Message.Create(message.A, message.ac, message.C, message.B);
            base.WndProc(ref m);
            message.D = m.Result;
        }

        protected virtual void RJ(bool disposing)
        {
            this.DisposeVariables(disposing);
        }

        protected virtual void DisposeVariables(bool disposing)
        {
            this.OnPreFreeLibrary(disposing);
        }

        protected virtual void OnPreFreeLibrary(bool disposing)
        {
            if (disposing && !this.disposed)
            {
                this.EJ();
                this.skin = null;
                this.disposed = true;
            }
        }

        /// <summary>The window has been subclassed.</summary>
        protected virtual void UJ(IntPtr handle)
        {
            this.OnAfterSkinChanged(handle);
        }

        /// <summary>The window is being given back.</summary>
        protected virtual void VJ(IntPtr handle)
        {
            this.OnBeforeSkinChanged(handle);
        }

        protected virtual void OnAfterSkinChanged(IntPtr handle)
        {
            this.OnAttachedToNC(handle);
        }

        protected virtual void OnAttachedToNC(IntPtr handle)
        {
        }

        public bool IsList => this.KJ;

        /// <summary>Draws the window, its frame and its children again.</summary>
        protected void UpdateFrame() => this.RM();

        protected virtual void OnBeforeSkinChanged(IntPtr handle)
        {
        }

        /// <summary>The window's handle, also before it is subclassed.</summary>
        public new IntPtr Handle => this.window;

        public bool IsAttached => this.NJ;

        public bool IsDisposed => this.KJ;

        /// <summary>Subclasses the window, unless it is already.</summary>
        internal virtual void Attach()
        {
            if (!this.IsAttached)
            {
                this.Subclass(this.window);
            }
        }

        /// <summary>Subclasses a window: from now on its messages come here.</summary>
        protected void Subclass(IntPtr handle)
        {
            this.AssignHandle(handle);
            this.UJ(handle);
        }

        /// <summary>Has the window compute and draw its frame again (SetWindowPos with SWP_FRAMECHANGED).</summary>
        protected void RegenerateNonClientArea()
        {
            CD.B(this.window, IntPtr.Zero, 0, 0, 0, 0, 0x37u);
        }

        /// <summary>Redraws the window, its frame and its children now.</summary>
        protected void RM()
        {
            CD.D(this.window, IntPtr.Zero, IntPtr.Zero, 0x585u);
        }

        /// <summary>Gives the window its visual style back (true) or takes it away (false).</summary>
        protected void WL(bool useTheme)
        {
            if (useTheme)
            {
                CD.O(this.window, IntPtr.Zero, IntPtr.Zero);
            }
            else
            {
                CD.N(this.window, string.Empty, string.Empty);
            }
        }

        /// <summary>Brings the skin up to date after its dialog was shown: everything is drawn again.</summary>
        internal void XJ()
        {
            this.FJ();
        }

        /// <summary>Marks the client area for painting.</summary>
        protected void YJ()
        {
            CD.I(this.window, IntPtr.Zero, true);
        }

        /// <summary>Paints the window now.</summary>
        protected void ZJ()
        {
            CD.D(this.window, IntPtr.Zero, IntPtr.Zero, 0x105u);
        }

        /// <summary>
        /// Paints the parent window's background into the canvas, shifted so that it lines up
        /// with this window at bounds.
        /// </summary>
        protected void ZL(QJ canvas, DJ bounds, DJ clip)
        {
            IntPtr parent = CD.zf(this.window);
            if (parent == IntPtr.Zero)
            {
                return;
            }
            DJ own = global::A.J.V(this.window);
            CD.XB origin = new CD.XB(own.IB, own.KB);
            CD.A(parent, ref origin);
            int x = bounds.IB - origin.A;
            int y = bounds.KB - origin.B;
            canvas.EB(clip);
            canvas.FB(x, y);
            CD.za(parent, 0x14u, canvas.JC, IntPtr.Zero);
            CD.za(parent, 0x318u, canvas.JC, new IntPtr(4));
            canvas.FB(-x, -y);
        }

        protected override void WndProc(ref Message m)
        {
            N message = new N();
            message.A = m.HWnd;
            message.B = m.LParam;
            message.C = m.WParam;
            message.D = m.Result;
            message.ac = m.Msg;
            this.ProcessMessage(ref message);
            m.Result = message.D;
            if (m.Msg == WM_NCDESTROY)
            {
                this.P?.Invoke(this, EventArgs.Empty);
            }
        }

        private void Start()
        {
            if (this.enabled && this.skin != null && !this.disposed && this.window != IntPtr.Zero)
            {
                this.Attach();
            }
        }
    }
}
