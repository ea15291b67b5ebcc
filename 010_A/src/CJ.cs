/*
 * Wraps a native window by handle. For message 0x9111 it calls YJ when the code from J.p(m.C) is 7
 * or 8 and the style cached at UJ has either bit of 0x30 set. That message never reaches base.QJ.
 */
using System;

using TelsaNex.Drawing;

namespace A {
    internal sealed class CJ : a {
        private RE skin;
        private int style;

        public CJ(IntPtr handle)
            : base(handle) {
        }

        protected override void QJ(ref a.N m) {
            int message = m.ac;
            if (message == 0x9111) {
                this.OnComboNotification(ref m);
            } else {
                base.QJ(ref m);
            }
        }

        private void OnComboNotification(ref a.N m) {
            int code = J.p(m.C);
            if ((code == 7) || (code == 8)) {
                if ((this.style & 0x00000030) != 0) {
                    this.YJ();
                }
            }
        }

        public override object GJ {
            get {
                return this.skin;
            }
            set {
                this.skin = (RE)value;
                base.GJ = value;
            }
        }

        protected override void RJ(bool disposing) {
            if (disposing && !base.KJ) {
                this.skin = null;
            }
            base.RJ(disposing);
        }

        protected override void UJ(IntPtr handle) {
            base.UJ(handle);
            this.WL(false);
            // Read once, after base.UJ and WL(false), so later style changes aren't seen by
            // OnComboNotification.
            this.style = J.D(handle, -16);
        }
    }
}
