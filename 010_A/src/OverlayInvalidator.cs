/*
 * Sends repaint notifications from a control to the Windows Forms designer's overlay service,
 * which it reaches only through reflection. Each InvalidateOverlays overload first fetches the
 * matching service method from a static cache and asks the control's Site for the service. It then
 * expresses the area in screen coordinates and invokes the method. If the type, method or service
 * is not found, the call does nothing. G and Notify simply forward to the overloads, and Dispose
 * drops the control reference.
 */
namespace A {
    using System.Drawing;
    using System.Reflection;
    using System.Windows.Forms;

    internal sealed class OverlayInvalidator : System.IDisposable {
        /// <summary>
        /// Shared by both getters, so whichever runs first loads it. If the type cannot be loaded,
        /// it stays null and every later lookup tries again.
        /// </summary>
        private static System.Type overlayServiceType;
        private static MethodInfo invalidateRectangleMethod;
        private static MethodInfo invalidateRegionMethod;
        private Control control;
        private bool disposed;

        public OverlayInvalidator(Control control) {
            this.control = control;
        }

        ~OverlayInvalidator() {
            this.Dispose(false);
        }

        public void Dispose() {
            this.Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only the disposing path clears the control. The finalizer passes false and leaves the
        /// state unchanged.
        /// </summary>
        internal void Dispose(bool disposing) {
            if (disposing && !this.disposed) {
                this.control = null;
                this.disposed = true;
            }
        }

        /// <summary>
        /// Invalidates the whole client area of the control.
        /// </summary>
        public void InvalidateOverlays() {
            MethodInfo method = GetInvalidateRectangleMethod();

            if (method != null) {
                object service = this.control.Site.GetService(overlayServiceType);

                if (service != null) {
                    Rectangle rect = this.control.ClientRectangle;
                    // ClientRectangle starts at (0,0), so only its location needs converting. For
                    // example, with a client origin at screen (300,200) and a size of 80x20, the
                    // result is (300,200,80,20).
                    rect.Location = this.control.PointToScreen(rect.Location);
                    method.Invoke(service, new object[] {
                        rect
                    });
                }
            }
        }

        public void InvalidateOverlays(DJ bounds) {
            MethodInfo method = GetInvalidateRectangleMethod();

            if (method != null) {
                object service = this.control.Site.GetService(overlayServiceType);

                if (service != null) {
                    // Only the location goes through PointToScreen. bounds.SB is used as the size
                    // unchanged.
                    Rectangle rect = new Rectangle(this.control.PointToScreen(EJ.D(bounds.OB)), bounds.SB);
                    method.Invoke(service, new object[] {
                        rect
                    });
                }
            }
        }

        public void InvalidateOverlays(DJ outer, DJ inner) {
            MethodInfo method = GetInvalidateRegionMethod();

            if (method != null) {
                object service = this.control.Site.GetService(overlayServiceType);

                if (service != null) {
                    // The region is the outer area minus the inner one, so only the band between
                    // them is sent. It is built in client coordinates, shifted by the screen
                    // position of the client origin, and disposed after the call returns.
                    using (Region region = new Region(DJ.H(outer))) {
                        region.Exclude(DJ.H(inner));
                        Point origin = this.control.PointToScreen(Point.Empty);
                        region.Translate(origin.X, origin.Y);
                        method.Invoke(service, new object[] {
                            region
                        });
                    }
                }
            }
        }

        public void InvalidateOverlays(System.IntPtr regionHandle) {
            MethodInfo method = GetInvalidateRegionMethod();

            if (method != null) {
                object service = this.control.Site.GetService(overlayServiceType);

                if (service != null) {
                    Point origin = this.control.PointToScreen(Point.Empty);
                    // The handle is passed to CD.K together with the screen offset of the client
                    // origin before it is wrapped as a Region.
                    CD.K(regionHandle, origin.X, origin.Y);
                    using (Region region = Region.FromHrgn(regionHandle)) {
                        method.Invoke(service, new object[] {
                            region
                        });
                    }
                }
            }
        }

        /// <summary>
        /// Lazily looks up the interface by its assembly-qualified name and picks the
        /// InvalidateOverlays overload that takes a Rectangle. The result is cached only once the
        /// lookup has succeeded.
        /// </summary>
        private static MethodInfo GetInvalidateRectangleMethod() {
            if (invalidateRectangleMethod == null) {
                if (overlayServiceType == null)
                    overlayServiceType = System.Type.GetType("System.Windows.Forms.Design.IOverlayService, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a");

                if (overlayServiceType != null)
                    invalidateRectangleMethod = overlayServiceType.GetMethod("InvalidateOverlays", new System.Type[] { typeof(Rectangle) });
            }

            return invalidateRectangleMethod;
        }

        /// <summary>
        /// Same lookup as the rectangle variant, but it selects the overload that takes a Region.
        /// </summary>
        private static MethodInfo GetInvalidateRegionMethod() {
            if (invalidateRegionMethod == null) {
                if (overlayServiceType == null)
                    overlayServiceType = System.Type.GetType("System.Windows.Forms.Design.IOverlayService, System.Design, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a");

                if (overlayServiceType != null)
                    invalidateRegionMethod = overlayServiceType.GetMethod("InvalidateOverlays", new System.Type[] { typeof(Region) });
            }

            return invalidateRegionMethod;
        }

        // Short names (L.CM): the skins tell the designer's overlays which area they repainted.
        public void G(DJ bounds) => this.InvalidateOverlays(bounds);
        public void G(DJ outer, DJ inner) => this.InvalidateOverlays(outer, inner);

        // Readable name (ControlProcessor.PaintListener).
        public void Notify(DJ bounds) => this.InvalidateOverlays(bounds);
    }
}
