using System;
using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// Keeps the state of the overlay that goes with a skinned form frame (TH): whether it is
    /// switched on (DJ), may animate (GV) and should show (HV), and the frame shape it follows
    /// (AV). The frame's messages pass through MU, which follows showing, activation and moves.
    /// No overlay window is created here: drawing one is left to the part that owns the shadow
    /// images (Z).
    /// </summary>
    internal sealed class ZI : IDisposable
    {
        private const int WM_SHOWWINDOW = 0x18;
        private const int WM_ACTIVATE = 0x06;
        private const int WM_WINDOWPOSCHANGED = 0x47;

        private TH owner;
        private bool enabled;
        private bool animate;
        private bool visible = true;
        private bool shown;
        private DJ bounds;
        private IntPtr region;
        private WI edges;

        public ZI(TH owner)
        {
            this.owner = owner;
        }

        /// <summary>The overlay may animate.</summary>
        public bool GV
        {
            set { this.animate = value; }
        }

        /// <summary>The overlay should show while its frame does.</summary>
        public bool HV
        {
            set { this.visible = value; }
        }

        /// <summary>Switches the overlay on or off.</summary>
        public void DJ(bool value)
        {
            this.enabled = value;
            this.FJ();
        }

        /// <summary>Brings the overlay up to date with the frame: shown only when on, wanted and the frame is visible.</summary>
        public void FJ()
        {
            this.shown = this.enabled && this.visible && this.owner != null && !this.owner.KJ && this.owner.OJ != IntPtr.Zero && CD.zb(this.owner.OJ);
        }

        /// <summary>The frame's bounds, its region and the edges that have a shape of their own.</summary>
        public void AV(DJ frameBounds, IntPtr frameRegion, WI shapedEdges)
        {
            this.bounds = frameBounds;
            this.region = frameRegion;
            this.edges = shapedEdges;
            this.FJ();
        }

        /// <summary>Follows the frame's messages.</summary>
        public void MU(ref Message m)
        {
            switch (m.Msg)
            {
            case WM_SHOWWINDOW:
                this.visible = m.WParam != IntPtr.Zero;
                this.FJ();
                break;
            case WM_ACTIVATE:
            case WM_WINDOWPOSCHANGED:
                this.FJ();
                break;
            }
        }

        public void Dispose()
        {
            this.enabled = false;
            this.shown = false;
            this.owner = null;
        }
    }
}
