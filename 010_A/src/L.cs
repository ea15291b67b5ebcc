using System;
using System.Drawing;
using System.Reflection;
using System.ComponentModel;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Base of the skins of managed controls. A skin subclasses its control's window once it is
    /// given its skin object (GJ) and the window exists, and again each time the window is
    /// recreated; every message then goes through QJ, and PL hands one on to the control.
    /// The readable name (ControlProcessor) is the same base: ProcessMessage comes before QJ,
    /// VisualProperties is GJ, DisposeVariables is RJ, OnStyleChanged is FJ, and
    /// OnAfterSkinChanged and OnBeforeSkinChanged follow UJ and VJ.
    /// </summary>
    internal abstract class L : NativeWindow, K
    {
        private const int WM_NCDESTROY = 0x82;
        private static readonly FieldInfo PaintEventKey = typeof(Control).GetField("EventPaint", BindingFlags.Static | BindingFlags.NonPublic);

        private Control control;
        private object skin;
        private OverlayInvalidator overlays;
        private bool enabled = true;
        private bool mode;
        private bool disposed;

        protected L(Control control)
        {
            this.control = control;
            this.overlays = new OverlayInvalidator(control);
            control.HandleCreated += this.OnHandleCreated;
            control.HandleDestroyed += this.OnHandleDestroyed;
        }

        /// <summary>Raised when the control's window is destroyed.</summary>
        public event EventHandler P;

        /// <summary>Turns skinning on or off: off gives the window back to the control.</summary>
        void K.DJ(bool value)
        {
            this.enabled = value;
            if (value)
            {
                this.Attach();
            }
            else
            {
                this.EJ();
            }
        }

        /// <summary>Gives the window back to the control.</summary>
        public virtual void EJ()
        {
            if (this.Handle != IntPtr.Zero)
            {
                IntPtr handle = this.Handle;
                this.VJ(handle);
                this.ReleaseHandle();
            }
        }

        /// <summary>The skin changed: everything is drawn again.</summary>
        public virtual void FJ()
        {
            this.OnStyleChanged();
        }

        public virtual void OnStyleChanged()
        {
            this.UL();
        }

        /// <summary>The skin object; setting it starts the skinning when the window exists.</summary>
        public virtual object GJ
        {
            get => this.VisualProperties;
            set => this.VisualProperties = value;
        }

        public virtual object VisualProperties
        {
            get => this.skin;
            set
            {
                this.skin = value;
                if (this.Handle == IntPtr.Zero)
                {
                    this.Attach();
                }
                else
                {
                    this.FJ();
                }
            }
        }

        /// <summary>Skinning is on: a skin object is set and the skin is not disposed.</summary>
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

        /// <summary>The control's window is subclassed.</summary>
        public bool NJ => this.Handle != IntPtr.Zero;

        public IntPtr OJ => this.Handle;

        public Control PJ => this.control;

        public virtual bool WJ => false;

        /// <summary>The designer's overlays of a sited control; null otherwise.</summary>
        public OverlayInvalidator CM => this.control != null && this.control.Site != null ? this.overlays : null;

        /// <summary>The skin may paint into the device contexts it is handed (attached and on).</summary>
        public bool DM => this.NJ && this.HJ;

        /// <summary>The application paints on the control too, so its own painting must run first.</summary>
        public bool FM
        {
            get
            {
                if (this.control == null || PaintEventKey == null)
                {
                    return false;
                }
                EventHandlerList events = (EventHandlerList)typeof(System.ComponentModel.Component)
                    .GetProperty("Events", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(this.control, null);
                return events[PaintEventKey.GetValue(null)] != null;
            }
        }

        /// <summary>The control is being disposed.</summary>
        public bool GM => this.control == null || this.control.Disposing || this.control.IsDisposed;

        public void Dispose()
        {
            this.RJ(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>Every message of the window; the default hands it on to the control.</summary>
        protected virtual void QJ(ref Message m)
        {
            this.PL(ref m);
        }

        /// <summary>Every message of the window, before QJ.</summary>
        protected virtual void ProcessMessage(ref Message m)
        {
            this.QJ(ref m);
        }

        /// <summary>Hands a message on to the control's own window procedure.</summary>
        protected void PL(ref Message m)
        {
            base.WndProc(ref m);
        }

        protected virtual void RJ(bool disposing)
        {
            this.DisposeVariables(disposing);
        }

        protected virtual void DisposeVariables(bool disposing)
        {
            if (disposing && !this.disposed)
            {
                this.EJ();
                this.control.HandleCreated -= this.OnHandleCreated;
                this.control.HandleDestroyed -= this.OnHandleDestroyed;
                this.overlays.Dispose();
                this.skin = null;
                this.control = null;
                this.disposed = true;
            }
        }

        /// <summary>The window is being destroyed (WM_NCDESTROY).</summary>
        protected virtual void TJ()
        {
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
        }

        protected virtual void OnBeforeSkinChanged(IntPtr handle)
        {
        }

        // Readable names of the same members.
        public bool IsDisposed => this.KJ;
        public bool IsSkinned => this.HJ;
        public bool MustPaintPalette => this.FM;
        public OverlayInvalidator PaintListener => this.CM;
        protected bool ownerDraw => this.MJ;
        protected void PaintPalette(ref Message m) => this.PL(ref m);
        protected void RegenerateNonClientArea() => this.SL();
        protected void Repaint() => this.YJ();
        protected void TrackMouseEvent(uint flags) => this.VL(flags);
        protected void DrawContainerBackground(QJ canvas, Control parent, DJ bounds, DJ clip) => this.ZL(canvas, parent, bounds, clip);
        protected void OnDrawBackgroundImage(QJ canvas, DJ bounds, DJ clip, EJ origin) => this.AM(canvas, bounds, clip, origin);

        /// <summary>Recomputes the frame (SetWindowPos with SWP_FRAMECHANGED).</summary>
        protected void SL()
        {
            CD.B(this.Handle, IntPtr.Zero, 0, 0, 0, 0, 0x37u);
        }

        /// <summary>Redraws the frame.</summary>
        protected void TL()
        {
            CD.D(this.Handle, IntPtr.Zero, IntPtr.Zero, 0x401u);
        }

        /// <summary>Redraws the window, its frame and its children.</summary>
        protected void UL()
        {
            CD.D(this.Handle, IntPtr.Zero, IntPtr.Zero, 0x485u);
        }

        /// <summary>Redraws part of the window and its children.</summary>
        protected void UL(DJ bounds)
        {
            CD.WB rect = global::A.J.N(bounds);
            CD.A(this.Handle, ref rect, IntPtr.Zero, 0x85u);
        }

        /// <summary>Asks for mouse tracking messages (TrackMouseEvent flags: 2 leave, 0x10 non-client).</summary>
        protected void VL(uint flags)
        {
            CD.IC track = new CD.IC();
            track.A = (uint)System.Runtime.InteropServices.Marshal.SizeOf(typeof(CD.IC));
            track.B = flags;
            track.fp = this.Handle;
            track.C = 0xFFFFFFFF;
            CD.A(ref track);
        }

        /// <summary>Gives the window its visual style back (true) or takes it away (false).</summary>
        protected void WL(bool useTheme)
        {
            if (useTheme)
            {
                CD.O(this.Handle, IntPtr.Zero, IntPtr.Zero);
            }
            else
            {
                CD.N(this.Handle, string.Empty, string.Empty);
            }
        }

        /// <summary>Marks the client area for painting.</summary>
        protected void YJ()
        {
            CD.I(this.Handle, IntPtr.Zero, true);
        }

        /// <summary>Paints the window now.</summary>
        protected void ZJ()
        {
            CD.D(this.Handle, IntPtr.Zero, IntPtr.Zero, 0x105u);
        }

        /// <summary>
        /// Paints a parent's background into the canvas, shifted so that it lines up with this
        /// control at bounds: the parent paints itself through WM_ERASEBKGND and WM_PRINTCLIENT.
        /// </summary>
        protected void ZL(QJ canvas, Control parent, DJ bounds, DJ clip)
        {
            if (parent == null || !parent.IsHandleCreated)
            {
                return;
            }
            Point origin = parent.PointToClient(this.control.PointToScreen(Point.Empty));
            int x = bounds.IB - origin.X;
            int y = bounds.KB - origin.Y;
            canvas.EB(clip);
            canvas.FB(x, y);
            CD.za(parent.Handle, 0x14u, canvas.JC, IntPtr.Zero);
            CD.za(parent.Handle, 0x318u, canvas.JC, new IntPtr(4));
            canvas.FB(-x, -y);
        }

        /// <summary>
        /// Paints the control's background image into bounds as its layout says, with the image
        /// origin at origin (tiled and unscaled images start there).
        /// </summary>
        protected void AM(QJ canvas, DJ bounds, DJ clip, EJ origin)
        {
            Image image = this.control.BackgroundImage;
            if (image == null)
            {
                return;
            }
            using (Graphics graphics = canvas.T(false))
            {
                graphics.SetClip((Rectangle)clip);
                graphics.IntersectClip((Rectangle)bounds);
                Rectangle area = bounds;
                switch (this.control.BackgroundImageLayout)
                {
                case ImageLayout.Tile:
                    using (TextureBrush brush = new TextureBrush(image, System.Drawing.Drawing2D.WrapMode.Tile))
                    {
                        brush.TranslateTransform(origin.A, origin.B);
                        graphics.FillRectangle(brush, area);
                    }
                    break;
                case ImageLayout.Center:
                    graphics.DrawImage(image, area.X + (area.Width - image.Width) / 2, area.Y + (area.Height - image.Height) / 2, image.Width, image.Height);
                    break;
                case ImageLayout.Stretch:
                    graphics.DrawImage(image, area);
                    break;
                case ImageLayout.Zoom:
                    float scale = Math.Min((float)area.Width / image.Width, (float)area.Height / image.Height);
                    int width = (int)(image.Width * scale);
                    int height = (int)(image.Height * scale);
                    graphics.DrawImage(image, area.X + (area.Width - width) / 2, area.Y + (area.Height - height) / 2, width, height);
                    break;
                default:
                    graphics.DrawImage(image, origin.A, origin.B, image.Width, image.Height);
                    break;
                }
            }
        }

        protected override void WndProc(ref Message m)
        {
            if (m.Msg == WM_NCDESTROY)
            {
                this.TJ();
                this.ProcessMessage(ref m);
                this.P?.Invoke(this, EventArgs.Empty);
                return;
            }
            this.ProcessMessage(ref m);
        }

        private void Attach()
        {
            if (this.enabled && this.skin != null && !this.disposed && this.Handle == IntPtr.Zero && this.control.IsHandleCreated)
            {
                this.AssignHandle(this.control.Handle);
                this.UJ(this.control.Handle);
            }
        }

        private void OnHandleCreated(object sender, EventArgs e)
        {
            this.Attach();
        }

        private void OnHandleDestroyed(object sender, EventArgs e)
        {
            this.EJ();
        }
    }
}
