/*
 * Subclasses a native window by handle to skin its items and track a hot item. QJ routes three
 * message values to WmMouseMove, WmMouseLeave and WmNotifyCustomDraw. The notification handler
 * draws the background, each item and the area past the last item through QJ buffers from the
 * skin. Item data, item rectangles, the count, the image list and the font are fetched through CD
 * calls, and the last two are cached. hotItem is kept by the mouse handlers and feeds the state
 * used when an item is drawn.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

using TelsaNex.Drawing;

namespace A {
    internal sealed class BJ : a {

        /// <summary>
        /// Length of the text buffer that GetItem allocates. GetItem passes 0x1ff, one less than
        /// this, as item.B.
        /// </summary>
        private const int MaxItemTextLength = 0x200;

        private AF skin;
        private IntPtr imageList;
        private FJ font;
        private Size imageSize;
        /// <summary>
        /// Set at notification stage 1 and reused by later stages for the buffer size and the empty
        /// area, so those stages rely on a stage-1 message coming first. Until then it is an
        /// all-zero Rectangle.
        /// </summary>
        private Rectangle headerBounds;
        private int hotItem;
        /// <summary>
        /// True once tracking has been requested through CD.A, so it isn't requested again on every
        /// move. WmMouseLeave clears it.
        /// </summary>
        private bool trackingMouse;

        public BJ(IntPtr handle)
            : base(handle) {
            this.hotItem = -1;
        }

        protected override void QJ(ref a.N m) {
            int message = m.ac;
            switch (message) {
                case 0x0200:
                    this.WmMouseMove(ref m);
                    return;

                case 0x2a3:
                    this.WmMouseLeave(ref m);
                    return;

                case 0x9400:
                    this.WmNotifyCustomDraw(ref m);
                    return;
            }
            base.QJ(ref m);
        }

        private void WmNotifyCustomDraw(ref a.N m) {
            CD.TC header = (CD.TC)Marshal.PtrToStructure(m.B, typeof(CD.TC));
            // The message is read as a CD.UC and handled here only when the header's hc is -12;
            // otherwise base.QJ handles it.
            if (header.hc == -12) {
                CD.UC customDraw = (CD.UC)Marshal.PtrToStructure(m.B, typeof(CD.UC));
                if (customDraw.hd == 1) {
                    this.headerBounds = J.W(m.A);
                    QJ graphics = this.skin.IB(this.headerBounds.Size);
                    // Each drawing pass is bracketed by graphics.Y and graphics.Z on the same he
                    // value.
                    graphics.Y(customDraw.he);
                    this.skin.KC(graphics, this.headerBounds);
                    graphics.Z(customDraw.he);
                    // Stages 1 and 0x10001 answer 0x74 even when nothing was drawn. Stage 2 and
                    // unknown stages answer 0.
                    m.D = new IntPtr(0x74);
                } else if (customDraw.hd == 0x10001) {
                    if (customDraw.hf.A != 0) {
                        QJ graphics = this.skin.IB(this.headerBounds.Size);
                        graphics.Y(customDraw.he);
                        int index = (int)(((IntPtr)customDraw.B).ToInt64());
                        DJ itemBounds = J.M(customDraw.hf);
                        CD.OC item = this.GetItem(index);
                        KL drawState;
                        int state = customDraw.hg;
                        // State bits are tested in priority order, then the hot item. For example,
                        // state 0x41 has bit 0x4 clear and bit 0x1 set, so it draws as KL.C even
                        // though 0x40 is also set.
                        if ((state & 0x0004) != 0) {
                            drawState = KL.A;
                        } else if ((state & 0x0001) != 0) {
                            drawState = KL.C;
                        } else if ((state & 0x0040) != 0) {
                            drawState = KL.B;
                        } else if (index == this.hotItem) {
                            drawState = KL.B;
                        } else {
                            drawState = KL.A;
                        }
                        this.DrawItem(graphics, ref item, itemBounds, drawState);
                        graphics.Z(customDraw.he);
                    }
                    m.D = new IntPtr(0x74);
                } else if (customDraw.hd == 2) {
                    DJ emptyArea = this.GetEmptyArea(this.headerBounds);
                    if (!emptyArea.I) {
                        QJ graphics = this.skin.IB(this.headerBounds.Size);
                        graphics.Y(customDraw.he);
                        this.skin.KC(graphics, emptyArea);
                        graphics.Z(customDraw.he);
                    }
                    m.D = new IntPtr(0);
                } else {
                    m.D = new IntPtr(0);
                }
            } else {
                base.QJ(ref m);
            }
        }

        private void WmMouseMove(ref a.N m) {
            base.QJ(ref m);
            int keys = J.p(m.C);
            // Hot tracking updates only while both low bits of the value from J.p(m.C) are clear.
            // The old and the new item rectangles are each passed to CD.yw.
            if ((keys & 3) == 0) {
                EJ pt = J.H(m.B);
                int item = this.HitTestItem(pt);
                if (item != this.hotItem) {
                    CD.WB itemRect = default(CD.WB);
                    if (this.hotItem != -1) {
                        this.GetItemRect(this.hotItem, ref itemRect);
                        CD.yw(m.A, ref itemRect, true);
                    }
                    if (item != -1) {
                        this.GetItemRect(item, ref itemRect);
                        CD.yw(m.A, ref itemRect, true);
                    }
                    this.hotItem = item;
                }
            }
            if (!this.trackingMouse) {
                CD.IC trackEvent = default(CD.IC);
                trackEvent.A = (uint)Marshal.SizeOf(typeof(CD.IC));
                trackEvent.fp = m.A;
                trackEvent.B = 0x2;
                trackEvent.C = 0;
                CD.A(ref trackEvent);
                this.trackingMouse = true;
            }
        }

        private void WmMouseLeave(ref a.N m) {
            // Unlike WmMouseMove, this handler doesn't call base.QJ. Clearing the flag lets the
            // next move request tracking again.
            this.trackingMouse = false;
            if (this.hotItem != -1) {
                CD.WB itemRect = default(CD.WB);
                this.GetItemRect(this.hotItem, ref itemRect);
                CD.yw(m.A, ref itemRect, true);
            }
            this.hotItem = -1;
        }

        public override object GJ {
            get {
                return this.skin;
            }
            set {
                this.skin = (AF)value;
                base.GJ = value;
            }
        }

        protected override void RJ(bool disposing) {
            if (disposing && !base.KJ) {
                // The wrapper owns the font and disposes it here, before the skin reference is
                // dropped.
                if (this.font != null) {
                    this.font.Dispose();
                }
                this.font = null;
                this.skin = null;
            }
            base.RJ(disposing);
        }

        private DJ GetEmptyArea(DJ bounds) {
            DJ rectangle = bounds;
            int itemCount = this.GetItemCount();
            for (int index = 0; index < itemCount; index++) {
                CD.WB itemRect = default(CD.WB);
                CD.A(base.OJ, 0x1207, index, ref itemRect);
                rectangle.IB += itemRect.C;
            }
            if (rectangle.IB < rectangle.LB) {
                return rectangle;
            } else {
                return DJ.K;
            }
        }

        private int HitTestItem(EJ point) {
            int itemCount = this.GetItemCount();
            // Linear scan with a half-open test, so a point equal to es or et falls outside the
            // item; the first match wins.
            for (int index = 0; index < itemCount; index++) {
                CD.WB itemRect = default(CD.WB);
                CD.A(base.OJ, 0x1207, index, ref itemRect);
                if ((point.A >= itemRect.eq) && (point.A < itemRect.es) && (point.B >= itemRect.er) && (point.B < itemRect.et)) {
                    return index;
                }
            }
            return -1;
        }

        private void GetItemRect(int index, ref CD.WB itemRect) {
            CD.A(base.OJ, 0x1207, index, ref itemRect);
        }

        private void DrawItem(QJ graphics, ref CD.OC item, Rectangle bounds, KL state) {
            this.skin.UE(graphics, bounds, EK.A, state);
            DJ contentBounds = bounds;
            contentBounds.Q(4, 2, 4, 2);
            DJ textBounds = contentBounds;
            // The low two bits of item.C pick the format: 0 keeps 0x24, 2 adds 0x1, 1 adds 0x2,
            // and 3 matches no case and keeps 0x24.
            int alignment = item.C & 3;
            uint format = 0x24;
            switch (alignment) {
                case 0:
                    break;

                case 2:
                    format |= 0x1;
                    break;

                case 1:
                    format |= 0x2;
                    break;
            }
            if ((item.C & 0x800) != 0 && (item.D >= 0)) {
                IntPtr images = this.GetImageList();
                if ((images != IntPtr.Zero) && !this.imageSize.IsEmpty) {
                    // The text's left edge moves right by the image width plus 6, narrowing it,
                    // and its width is floored at 0. The image's x is the measured text's left
                    // minus the image width and 8, but never left of contentBounds. For a 16-pixel
                    // image in a 24-high item at y 0, y is 0 + 4 + 1 = 5.
                    textBounds.IB += this.imageSize.Width + 6;
                    if (textBounds.TB < 0) {
                        textBounds.TB = 0;
                    }
                    DJ measured = (item.gh != "") ? graphics.TB(item.gh, textBounds, this.GetFont(), format) : textBounds;
                    CD.O(this.imageList, item.D, graphics.JC, Math.Max(contentBounds.IB, (measured.HB - this.imageSize.Width) - 8), bounds.Y + ((bounds.Height - this.imageSize.Height) / 2) + 1, 1);
                }
            }
            if (item.gh != "") {
                this.skin.NC(graphics, item.gh, textBounds, this.GetFont(), format | 0x8000, state);
            }
        }

        private int GetItemCount() {
            return CD.A(base.OJ, 0x1200u, 0, 0);
        }

        private IntPtr GetImageList() {
            // Fetched on first use and cached along with its image size. A zero result is not
            // cached, so the next call asks again; GetFont works the same way for the font.
            if (this.imageList == IntPtr.Zero) {
                this.imageList = CD.za(base.OJ, 0x1209, IntPtr.Zero, IntPtr.Zero);
                if (this.imageList != IntPtr.Zero) {
                    int width = 0;
                    int height = 0;
                    CD.Y(this.imageList, ref width, ref height);
                    this.imageSize = new Size(width, height);
                }
            }
            return this.imageList;
        }

        private FJ GetFont() {
            if (this.font == null) {
                IntPtr fontHandle = CD.B(base.OJ, 0x31, 0, IntPtr.Zero);
                if (fontHandle != IntPtr.Zero) {
                    this.font = new FJ(fontHandle);
                }
            }
            return this.font;
        }

        private CD.OC GetItem(int index) {
            CD.OC item = default(CD.OC);
            item.A = 0xb7;
            item.gh = new string('\0', MaxItemTextLength);
            item.B = 0x1ff;
            CD.A(base.OJ, 0x120b, index, ref item);
            return item;
        }

        protected override void UJ(IntPtr handle) {
            base.UJ(handle);
            int style = J.D(handle, -16);
            style |= 4;
            J.G(handle, -16, style);
            IntPtr fontHandle = CD.B(handle, 0x31, 0, IntPtr.Zero);
            if (fontHandle != IntPtr.Zero) {
                this.font = new FJ(fontHandle);
            }
            this.YJ();
        }

        protected override void VJ(IntPtr handle) {
            base.VJ(handle);
            this.YJ();
        }
    }
}
