/*
 * Adapts a ListBox, or a CheckedListBox when one is passed in, to a skin object. QJ sends the
 * messages it recognises to handlers and passes every other message to the base class. For a
 * CheckedListBox, paint and item-draw messages reach the base through CallWithCheckStyle, which
 * holds MI at AI.DB only for that call. The first paint hands message 14598 to CD.B, and QJ routes
 * 14598 to WmDeferredUpdate. The skin and the cached brush are shared by the color, border and
 * scroll-bar handlers and released in RJ.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
namespace A {
	internal sealed class AN : NB {
		private const int WmReflectDrawItem=8235;
		private NE skin;
		private GJ backBrush;
		private ListBox listBox;
		/// <summary>
		/// Set only in the constructor, so a list box wrapped here keeps the same paint path for
		/// the life of this object.
		/// </summary>
		private bool isCheckedList;
		private bool drawDisabled;
		private bool updatePosted;
		
		public AN(ListBox control) : base(control, new LH()) {
			this.listBox=control;
			if (control is CheckedListBox) {
				this.isCheckedList=true;
			}
		}
		
		protected override void QJ(ref System.Windows.Forms.Message message) {
			// While MJ is set, these messages go to PL and skip both the handlers below and the
			// base class.
			if (this.MJ) {
				switch (message.Msg) {
					case 160:
					case 161:
					case 162:
					case 163:
					case 164:
					case 165:
					case 512:
					case 514:
						this.PL(ref message);
						return;
				}
			}
			switch (message.Msg) {
				case WmReflectDrawItem:
					this.WmDrawItem(ref message);
					return;
					
				case 15:
					WmPaint(ref message);
					return;

				case 14598:
					this.WmDeferredUpdate(ref message);
					return;

				case 37172:
					this.WmCtlColor(ref message);
					return;


				default:
					base.QJ(ref message);
					return;
			}
		}
		
		private void CallWithCheckStyle(ref System.Windows.Forms.Message message) {
			// Starts at AI.A so that finally has a value to restore even if MI.Z throws.
			AI previous=AI.A;
			try {
				previous=MI.Z(AI.DB, true);
				base.QJ(ref message);            
			}
			finally {
				// Restoring in finally keeps MI from staying at AI.DB if the base handler throws.
				MI.AB(previous);
			}
		}

		private void WmPaint(ref System.Windows.Forms.Message message) {
			if (!this.isCheckedList) {
				base.QJ(ref message);
			} else {
				this.CallWithCheckStyle(ref message);
			}
			// updatePosted is set here and cleared nowhere in this class, so CD.B receives 14598
			// at most once per instance, after the first paint has gone through the base.
			if (!this.updatePosted) {
				this.updatePosted=true;
				CD.B(this.OJ, 14598u, 0, 0);
			}
		}

		private void ForwardMessage(ref System.Windows.Forms.Message message) {
			if (!this.isCheckedList) {
				base.QJ(ref message);
			} else {
				this.CallWithCheckStyle(ref message);
			}
		}
		
		private void WmDrawItem(ref System.Windows.Forms.Message message) {
			if (!this.isCheckedList) {
				base.QJ(ref message);
			} else {
				this.CallWithCheckStyle(ref message);
			}
		}

		private void ForwardMessageAlt(ref System.Windows.Forms.Message message) {
			if (!this.isCheckedList) {
				base.QJ(ref message);
			} else {
				this.CallWithCheckStyle(ref message);
			}
		}

		private void ForwardMessageOther(ref System.Windows.Forms.Message message) {
			if (!this.isCheckedList) {
				base.QJ(ref message);
			} else {
				this.CallWithCheckStyle(ref message);
			}
		}

		private void WmDeferredUpdate(ref System.Windows.Forms.Message message) {
			// Runs UL only when TO.GD.I holds; the message is answered with zero either way.
			if (this.TO.GD.I) {
				this.UL();
			}
			message.Result=System.IntPtr.Zero;
		}

		private void WmCtlColor(ref System.Windows.Forms.Message message) {
			// WParam carries the device context, and Result returns a brush handle.
			System.IntPtr hdc=message.WParam;
			TI foreColor=new TI(this.listBox.ForeColor);
			TI backColor=new TI(this.listBox.BackColor);
			// drawDisabled wins over every other case: fixed skin values are set, and Result gets
			// the skin's BC brush.
			if (this.drawDisabled) {
				CD.P(hdc, this.skin.ZB.Z);
				CD.Q(hdc, ((D)this.skin).JB(CH.R).Z);
				message.Result=this.skin.BC.H;
				return;
			}
			// A disabled list box only sets the CD.P value and returns without calling CD.Q.
			if (!this.listBox.Enabled) {
				if (backColor.GB==System.Drawing.KnownColor.Window) {
					CD.P(hdc, this.skin.ZB.Z);
					message.Result=this.skin.BC.H;
					return;
				} else {
					// When FB is true the color is looked up in the skin by GB, so the skin
					// decides the brush; otherwise DQ builds or reuses a brush for the literal
					// color.
					if (backColor.FB==true) {
						CD.P(hdc, ((D)this.skin).JB(backColor.GB).Z);
						message.Result=((D)this.skin).KB(backColor.GB).H;
						return;
					} else {
						CD.P(hdc, backColor.Z);
						message.Result=this.DQ(backColor).H;
						return;
					}
				}
			}
			// Enabled path: the CD.Q value is set first, then the CD.P value and brush are chosen
			// by the same three-way test as the disabled path, but with YB and AC.
			if (foreColor.GB==System.Drawing.KnownColor.WindowText) {
				CD.Q(hdc, this.skin.XB.Z);
			} else {
				if (foreColor.FB==true) {
					CD.Q(hdc, ((D)this.skin).JB(foreColor.GB).Z);
				} else {
					CD.Q(hdc, foreColor.Z);
				}
			}
			if (backColor.GB==System.Drawing.KnownColor.Window) {
				CD.P(hdc, this.skin.YB.Z);
				message.Result=this.skin.AC.H;
				return;
			} else {
				if (backColor.FB==true) {
					CD.P(hdc, ((D)this.skin).JB(backColor.GB).Z);
					message.Result=((D)this.skin).KB(backColor.GB).H;
					return;
				} else {
					CD.P(hdc, backColor.Z);
					message.Result=this.DQ(backColor).H;
					return;
				}
			}
		}

		public override object GJ {
			get {
				return this.skin;
			}
			set {
				// The cast throws for a value that is not an NE, so base.GJ is never updated with
				// a value of the wrong type.
				this.skin=(NE)value;
				base.GJ=value;
			}
		}

		protected override void RJ(bool disposing) {
			if (disposing) {
				// KJ guards the cleanup so a repeated dispose does not touch the already-nulled
				// fields; base.RJ runs in every case.
				if (!this.KJ) {
					if (this.backBrush!=null) {
						this.backBrush.Dispose();
					}
					this.listBox=null;
					this.skin=null;
					this.backBrush=null;
				}
			}
			base.RJ(disposing);
		}

		protected override void UJ(System.IntPtr handle) {
			base.UJ(handle);
			// Any exception from setting ThreeDCheckBoxes or from UL is swallowed after the base
			// has handled the new handle.
			try {
				if (this.isCheckedList&&!VH.X) {
					((CheckedListBox)this.listBox).ThreeDCheckBoxes=true;
				}
				if (CD.zb(handle)) {
					this.UL();
				}
			} catch {}
		}

		protected override void VJ(System.IntPtr handle) {
			base.VJ(handle);
			this.UL();
		}
		
		protected override void UK(KH info) {
			base.UK(info);
			// The border width in info.OD comes from the skin for Fixed3D, is 1 for FixedSingle
			// and 0 for None.
			if (this.listBox.BorderStyle==BorderStyle.Fixed3D) {
				info.OD=this.skin.CC;
			} else {
				if (this.listBox.BorderStyle==BorderStyle.FixedSingle) {
					info.OD=1;
				} else {
					info.OD=0;
				}
			}
		}

		protected override void SK(QJ canvas, DJ bounds, System.IntPtr hdc) {
			if (this.listBox.BorderStyle==BorderStyle.Fixed3D) {
				// The extra fill with skin.AC happens only when the border width stored in TO.OD
				// is more than 1.
				if (this.TO.OD>1) {
					this.NO(canvas, bounds, this.skin.AC);
				}
				this.skin.VB(canvas, bounds, PG.A);
			} else {
				if (this.listBox.BorderStyle==BorderStyle.FixedSingle) {
					canvas.JB(bounds, TI.O);
				}
			}
			base.SK(canvas, bounds, hdc);
		}

		protected override void EL(MH scrollBar) {
			if (!this.XO) {
				// Visible only when VD is positive and not above UD, e.g. VD 5 and UD 10 shows the
				// bar, while VD 0, or VD 12 with UD 10, hides it.
				bool showScrollBar=scrollBar.VD>0&&!(scrollBar.VD>scrollBar.UD);
				if (showScrollBar!=scrollBar.HE) {
					scrollBar.HE=showScrollBar;
					int styleBit=(scrollBar.SD==SG.B)?2097152:1048576;
					int style=global::A.J.D(this.OJ, -16);
					if (showScrollBar) {
						style=style|styleBit;
					} else {
						// XOR would set a bit that is clear, so the bit is flipped only when it is
						// present.
						if ((style&styleBit)!=0) {
							style=style^styleBit;
						}
					}
					global::A.J.G(this.OJ, -16, style);
					if (this.drawDisabled) {
						scrollBar.IE=false;
					}
					this.UL();
				}
			}
		}
	
		public GJ DQ(TI color) {
			// Returns null when color.X is set. The brush is owned here, replaced when TI.U
			// reports a difference and disposed in RJ, so callers must not dispose it.
			if (color.X) {
				return null;
			}
			if (this.backBrush==null) {
				this.backBrush=new GJ(color);
			} else {
				if (TI.U(color, this.backBrush.G)) {
					this.backBrush.Dispose();
					this.backBrush=new GJ(color);
				}
			}
			return this.backBrush;
		}

		internal bool EQ {
			get {
				return this.drawDisabled;
			}
			// Read by WmCtlColor and EL, so a change shows after the next color message or
			// scroll-bar update.
			set {
				this.drawDisabled=value;
			}
		}

		protected override bool HL {
			get {
				return false;
			}
		}
	}
}
