/*
 * Takes over a WinForms TrackBar's custom draw, so the renderer in `renderer` draws the channel
 * and thumb while ticks keep default drawing. QJ handles three messages: the reflected color and
 * notify messages, and WM_MOVE. When `transparent` is set, the parent's background is painted
 * under the ticks, the thumb and the thumb's previous area. The thumb rectangle from each thumb
 * item is kept in `thumbBounds` for the next channel item. UJ and VJ push the maximum to the
 * control through RefreshRange.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace A {

	internal sealed class UN : L {

		private const Int32 WM_MOVE = 0x0003;
		private const Int32 ReflectedCtlColorStatic = 0x9138;
		private const Int32 ReflectedNotify = 0x9400;

		private const Int32 NM_CUSTOMDRAW = -12;
		private const Int32 CDDS_PREPAINT = 0x00000001;
		private const Int32 CDDS_ITEMPREPAINT = 0x00010001;
		private const Int32 CDRF_DODEFAULT = 0x00000000;
		private const Int32 CDRF_SKIPDEFAULT = 0x00000004;
		private const Int32 CDRF_NOTIFYITEMDRAW = 0x00000020;
		private const Int32 CDIS_SELECTED = 0x0001;

		private const Int32 TBCD_TICS = 1;
		private const Int32 TBCD_THUMB = 2;
		private const Int32 TBCD_CHANNEL = 3;

		private const UInt32 TBM_SETRANGEMAX = 0x0408;
		private const Int32 GWL_STYLE = -16;
		private const Int32 TBS_TRANSPARENTBKGND = 0x1000;
		private const Int32 NULL_BRUSH = 5;

		private TrackBar trackBar;

		private CB renderer;

		/// <summary>
		/// Thumb rectangle from the last TBCD_THUMB item. The channel pass repaints the parent's
		/// background there unless thumbBounds.I holds.
		/// </summary>
		private DJ thumbBounds;

		private Boolean transparent;

		public UN(TrackBar trackBar) : base(trackBar) {

			this.trackBar = trackBar;

			// Only TabPage and GroupBox parents start out transparent.
			this.transparent = (this.trackBar.Parent is TabPage || this.trackBar.Parent is GroupBox);

			this.trackBar.ParentChanged += this.OnParentChanged;

		}

		private void OnParentChanged(Object sender, System.EventArgs e) {

			// Recomputed only while still transparent, so once it becomes false it stays false for
			// this instance.
			if (this.trackBar.Parent != null && this.transparent) {
				this.transparent = (this.trackBar.Parent is TabPage || this.trackBar.Parent is GroupBox);
			}

		}

		public override void FJ() {

			base.FJ();

			if (this.HJ) {
				this.RefreshRange();
			}

		}

		public override Object GJ {
			get { return this.renderer; }
			set {
				this.renderer = (CB)value;
				base.GJ = value;
			}
		}

		protected override void QJ(ref Message m) {

			switch (m.Msg) {

			case ReflectedCtlColorStatic:
				this.WmCtlColor(ref m);
				return;

			case ReflectedNotify:
				this.WmNotify(ref m);
				return;

			case WM_MOVE:
				this.WmMove(ref m);
				return;

			default:
				base.QJ(ref m);
				return;

			}

		}

		private void WmEraseBackground(ref Message m) {

			IntPtr hdc = m.WParam;

			DJ bounds = global::A.J.Y(m.HWnd);

			QJ canvas = this.renderer.IB(bounds.SB);

			canvas.NB(bounds, this.renderer.AC);

			canvas.XB(hdc, bounds);

			m.Result = new IntPtr(1);

		}

		private void WmCtlColor(ref Message m) {

			// The stock NULL_BRUSH from CD.M lets the parent show through. Control or other known
			// colors get a skin brush handle. For any other color, m.Result is left as it arrived
			// and base.QJ is not called.
			if (this.transparent) {
				m.Result = CD.M(NULL_BRUSH);
			}
			else {

				TI backColor = new TI(this.trackBar.BackColor);

				if (backColor.GB == KnownColor.Control) {
					m.Result = this.renderer.AC.H;
				}
				else if (backColor.FB) {
					m.Result = ((D)this.renderer).KB(backColor.GB).H;
				}

			}

		}

		private void WmMove(ref Message m) {

			base.QJ(ref m);

			// When transparent, the background behind the control changes with its position, so
			// RefreshRange runs after a move.
			if (this.transparent) {
				this.RefreshRange();
			}

		}

		private void WmNotify(ref Message m) {

			CD.TC header = (CD.TC)Marshal.PtrToStructure(m.LParam, typeof(CD.TC));

			if (header.hc == NM_CUSTOMDRAW) {

				CD.UC draw = (CD.UC)Marshal.PtrToStructure(m.LParam, typeof(CD.UC));

				// Asking for item-draw notifications at prepaint is what makes the control send
				// the per-part CDDS_ITEMPREPAINT messages handled below.
				if (draw.hd == CDDS_PREPAINT) {

					m.Result = new IntPtr(CDRF_NOTIFYITEMDRAW);

				}
				else if (draw.hd == CDDS_ITEMPREPAINT) {

					DJ bounds = global::A.J.Y(m.HWnd);

					QJ canvas = this.renderer.IB(bounds.SB);

					// The canvas is bound to the custom-draw DC in draw.he. Z releases it at the
					// end of this branch, for every part.
					canvas.Y(draw.he);

					// The part id comes from draw.B as TBCD_TICS, TBCD_THUMB or TBCD_CHANNEL.
					// Other ids keep whatever m.Result already holds.
					Int32 part = (Int32)((IntPtr)draw.B).ToInt64();

					if (part == TBCD_TICS) {

						if (this.transparent) {
							this.ZL(canvas, this.trackBar.Parent, bounds, bounds);
						}

						// Ticks keep default drawing, with only the parent's background painted
						// first when transparent.
						m.Result = new IntPtr(CDRF_DODEFAULT);

					}
					else if (part == TBCD_CHANNEL) {

						if (draw.hf.A != 0) {

							DJ channel = global::A.J.M(draw.hf);

							IK orientation = this.trackBar.Orientation == Orientation.Horizontal ? IK.A : IK.B;

							if (this.transparent && !this.thumbBounds.I) {

								// BB and AB bracket the parent paint so it covers only the old
								// thumb area.
								canvas.BB(this.thumbBounds);

								this.ZL(canvas, this.trackBar.Parent, bounds, this.thumbBounds);

								canvas.AB();

							}

							this.renderer.TC(canvas, channel, orientation, global::A.RL.A);

						}

						m.Result = new IntPtr(CDRF_SKIPDEFAULT);

					}
					else if (part == TBCD_THUMB) {

						if (draw.hf.A != 0) {

							DJ thumb = global::A.J.M(draw.hf);

							this.thumbBounds = thumb;

							if (this.transparent) {

								canvas.BB(thumb);

								this.ZL(canvas, this.trackBar.Parent, bounds, thumb);

								canvas.AB();

							}

							IK thumbStyle;

							// Picks one of six thumb shapes from orientation and tick side. For
							// example, a horizontal bar with TickStyle.TopLeft uses IK.E, and None
							// or BottomRight uses IK.D.
							if (this.trackBar.Orientation == Orientation.Horizontal) {

								if (this.trackBar.TickStyle == TickStyle.TopLeft) {
									thumbStyle = IK.E;
								}
								else if (this.trackBar.TickStyle == TickStyle.Both) {
									thumbStyle = IK.C;
								}
								else {
									thumbStyle = IK.D;
								}

							}
							else {

								if (this.trackBar.TickStyle == TickStyle.TopLeft) {
									thumbStyle = IK.G;
								}
								else if (this.trackBar.TickStyle == TickStyle.Both) {
									thumbStyle = IK.F;
								}
								else {
									thumbStyle = IK.H;
								}

							}

							SL state;

							Int32 itemState = draw.hg;

							// Priority is disabled, then selected (CDIS_SELECTED in the item
							// state), then focused, then normal.
							if (!this.trackBar.Enabled) {
								state = global::A.SL.E;
							}
							else if ((itemState & CDIS_SELECTED) != 0) {
								state = global::A.SL.C;
							}
							else if (this.trackBar.Focused) {
								state = global::A.SL.D;
							}
							else {
								state = global::A.SL.A;
							}

							this.renderer.UC(canvas, thumb, thumbStyle, state);

						}

						// Returns SKIPDEFAULT even when draw.hf.A is zero, so the default thumb is
						// never drawn.
						m.Result = new IntPtr(CDRF_SKIPDEFAULT);

					}

					canvas.Z(draw.he);

				}
				else {
					m.Result = new IntPtr(CDRF_DODEFAULT);
				}

			}
			else {
				base.QJ(ref m);
			}

		}

		protected override void RJ(Boolean disposing) {

			if (disposing && !this.KJ) {
	
				this.trackBar.ParentChanged -= this.OnParentChanged;
			
				this.renderer = null;
				this.trackBar = null;

			}

			base.RJ(disposing);
		
		}

		private void RefreshRange() {

			if (this.NJ) {
				// Only while NJ holds. wParam 1 tells the trackbar to redraw after the maximum is
				// set.
				CD.A(this.OJ, TBM_SETRANGEMAX, 1, this.trackBar.Maximum);
			}

		}

		protected override void UJ(IntPtr handle) {

			base.UJ(handle);

			Int32 style = global::A.J.D(handle, GWL_STYLE);

			// If the native control already has a transparent-background style, the parent paint
			// here is turned off.
			if ((style & TBS_TRANSPARENTBKGND) != 0) {
				this.transparent = false;
			}
		
			this.RefreshRange();

			this.YJ();

		}

		protected override void VJ(IntPtr handle) {

			base.VJ(handle);

			this.RefreshRange();

			this.YJ();

		}

	}

}
