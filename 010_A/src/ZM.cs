/*
 * Paints a TabControl from a skin. QJ sends paint, size, erase, print-client, focus, mouse,
 * UI-state and horizontal-scroll messages to handlers here, but while MJ is set, focus and mouse
 * messages go straight to the base. When Appearance is 0, DrawTabs lays down the background from
 * the parent or from the control set through R.AK, draws the page frame, then each unselected tab
 * in the clip, and the selected tab last. State gathered from messages (mousePoint, focused,
 * hideAccelerators, hideFocus, hasUpDown) and the font copy in tabFont feed DrawTab. Font changes
 * and handle creation or destruction rebuild or drop tabFont.
 */
using System.Windows.Forms;
namespace A {
	internal sealed class ZM : L, R {
		private const int TabInset=4;
		private TabControl tabControl;
		private System.Windows.Forms.Control backgroundControl;
		private XE skin;
		private FJ tabFont;
		/// <summary>
		/// Set from WmMouseMove and reset to (-1, -1) by WmMouseLeave; DrawTabs tests it against
		/// each unselected tab to choose the hover state.
		/// </summary>
		private EJ mousePoint;
		private bool hideAccelerators;
		private bool hideFocus;
		private bool hasUpDown;
		private bool focused;
		
		public ZM(TabControl control) : base(control) {
			// Accelerators start hidden and focus cues shown until WmUpdateUIState changes them.
			this.hideAccelerators=true;
			this.hideFocus=false;
			this.tabControl=control;
			// RJ removes this handler with a new delegate for the same target and method, which
			// matches by delegate equality.
			this.tabControl.FontChanged+=new System.EventHandler(this.OnTabFontChanged);
		}
		
		protected override void QJ(ref System.Windows.Forms.Message message) {
			// With MJ set, these messages skip the handlers below, so focused and mousePoint keep
			// their old values.
			if (this.MJ) {
				switch (message.Msg) {
					case 7:
					case 8:
					case 512:
					case 675:
						base.QJ(ref message);
						return;
				}
			}
			switch (message.Msg)	{
				case 15:
					WmPaint(ref message);
					return;

				case 5:
					this.WmSize(ref message);
					return;

				case 20:
					WmEraseBackground(ref message);
					return;

				case 792:
					this.WmPrintClient(ref message);
					return;

				case 7:
					WmSetFocus(ref message);
					return;

				case 8:
					WmKillFocus(ref message);
					return;

				case 512:
					this.WmMouseMove(ref message);
					return;

				case 675:
					this.WmMouseLeave(ref message);
					return;

				case 296:
					this.WmUpdateUIState(ref message);
					return;
					
				case 276:
					this.WmHScroll(ref message);
					return;

				default:
					base.QJ(ref message);
					return;
			}
		}

		private void WmPaint(ref System.Windows.Forms.Message message) {
			// A non-zero Appearance leaves painting to the base. Otherwise a handle in WParam is
			// painted directly, and only without one does the CD.A and CD.yq path run.
			if ((int)this.tabControl.Appearance!=0) {
				base.QJ(ref message);
			} else {
				if (!message.WParam.Equals(System.IntPtr.Zero)) {
					this.PaintTo(message.WParam);
				} else {
					// When FM is set, PL runs first and this method still paints afterwards.
					if (this.FM) {
						this.PL(ref message);
					}

					CD.KC paintStruct;
					System.IntPtr hdc=CD.A(message.HWnd, out paintStruct);
					DJ clipRect=global::A.J.M(paintStruct.fr);
					if (clipRect.J) {
						DJ bounds=global::A.J.W(message.HWnd);
						QJ canvas=this.skin.IB(bounds.SB);
						canvas.BB(clipRect);
						this.DrawTabs(canvas, bounds, clipRect);
						canvas.XB(hdc);
					}
					CD.yq(message.HWnd, ref paintStruct);
					// CM, when present, gets the same rectangle that was just painted.
					if (this.CM!=null) {
						this.CM.G(clipRect);
					}
				}
			}
			message.Result=System.IntPtr.Zero;
		}

		private void WmPrintClient(ref System.Windows.Forms.Message message) {
			System.IntPtr hdc=message.WParam;
			if (!hdc.Equals(System.IntPtr.Zero)) {
				this.PaintTo(hdc);
			}
			message.Result=System.IntPtr.Zero;
		}

		private void PaintTo(System.IntPtr hdc) {
			// The whole client area serves as both bounds and clip, so every tab is drawn.
			DJ bounds=global::A.J.Y(this.OJ);
			QJ canvas=this.skin.IB(bounds.SB);
			this.DrawTabs(canvas, bounds, bounds);
			canvas.XB(hdc, bounds);
			if (this.CM!=null) {
				this.CM.G(bounds);
			}
		}

		private void WmEraseBackground(ref System.Windows.Forms.Message message) {
			// Only a non-zero Appearance draws the skin background here; with Appearance 0
			// DrawTabs covers the background during paint. The message is answered with 1 in both
			// cases.
			if ((int)this.tabControl.Appearance!=0) {
				System.IntPtr hdc=message.WParam;
				CD.WB clipBox;
				CD.D(hdc, out clipBox);
				DJ clipRect=global::A.J.M(clipBox);
				if (clipRect.J) {
					QJ canvas=this.skin.IB(clipRect.SB);
					this.skin.SC(canvas, clipRect, clipRect);
					canvas.XB(hdc, clipRect);
				}
			}
			message.Result=new System.IntPtr((int)1);
		}

		private void WmUpdateUIState(ref System.Windows.Forms.Message message) {
			// Action 1 hides and action 2 shows; state bit 2 governs accelerators and bit 1 focus
			// cues, e.g. action 2 with state 3 shows both. Any other action changes nothing, and
			// the message still reaches the base.
			int action=global::A.J.K(message.WParam);
			int state=global::A.J.L(message.WParam);
			if (action==1) {
				if ((state&2)!=0) {
					this.hideAccelerators=true;
				}
				if ((state&1)!=0) {
					this.hideFocus=true;
				}
			} else if (action==2) {
				if ((state&2)!=0) {
					this.hideAccelerators=false;
				}
				if ((state&1)!=0) {
					this.hideFocus=false;
				}
			}
			base.QJ(ref message);
		}

		private void WmSize(ref System.Windows.Forms.Message message) {
			base.QJ(ref message);
			// The base resize can add or remove the up-down child, so hasUpDown is checked again
			// after it.
			this.hasUpDown=this.HasVisibleUpDown();
		}

		private void WmSetFocus(ref System.Windows.Forms.Message message) {
			base.QJ(ref message);
			this.focused=true;
			// Only the selected tab draws a focus cue, so only its rectangle is invalidated; the
			// range test skips SelectedIndex -1 when there are no tabs.
			int selectedIndex=this.tabControl.SelectedIndex;
			if (selectedIndex>=0&&selectedIndex<this.tabControl.TabCount) {
				this.tabControl.Invalidate(this.tabControl.GetTabRect(selectedIndex), false);
			}
		}

		private void WmHScroll(ref System.Windows.Forms.Message message) {
			this.YJ();
			base.QJ(ref message);
		}

		private void WmKillFocus(ref System.Windows.Forms.Message message) {
			base.QJ(ref message);
			this.focused=false;
			int selectedIndex=this.tabControl.SelectedIndex;
			if (selectedIndex>=0&&selectedIndex<this.tabControl.TabCount) {
				this.tabControl.Invalidate(this.tabControl.GetTabRect(selectedIndex), false);
			}
		}

		private void WmMouseMove(ref System.Windows.Forms.Message message) {
			this.mousePoint=global::A.J.H(message.LParam);
			base.QJ(ref message);
		}

		private void WmMouseLeave(ref System.Windows.Forms.Message message) {
			this.mousePoint=new EJ(-1, -1);
			base.QJ(ref message);
		}

		System.Windows.Forms.Control R.AK {
			get {
				return this.backgroundControl;
			}
			set {
				this.backgroundControl=value;
			}
		}
		
		public override object GJ {
			get {
				return this.skin;
			}
			set {
				this.skin=(XE)value;
				base.GJ=value;
			}
		}

		public override bool LJ {
			get {
				return true;
			}
		}

		protected override void RJ(bool disposing) {
			if (disposing) {
				if (!this.KJ) {
					if (this.tabFont!=null) {
						this.tabFont.Dispose();
					}
					this.tabControl.FontChanged-=new System.EventHandler(this.OnTabFontChanged);
					this.skin=null;
					this.tabControl=null;
				}
			}				
			base.RJ(disposing);
		}

		private void DrawTabs(QJ canvas, DJ bounds, DJ clipRect) {
			DJ displayRect=global::A.DJ.H(this.tabControl.DisplayRectangle);
			DJ visibleRect;
			System.Windows.Forms.Control backgroundParent=this.tabControl.Parent;
			visibleRect=global::A.DJ.O(bounds, clipRect);
			// The R.AK control replaces the parent as background source only when its handle
			// exists and CD.zb accepts that handle.
			if (this.backgroundControl!=null&&this.backgroundControl.IsHandleCreated&&CD.zb(this.backgroundControl.Handle)) {
				backgroundParent=this.backgroundControl;
			}
			this.ZL(canvas, backgroundParent, bounds, visibleRect);
			
			if (this.tabControl.Alignment!=TabAlignment.Bottom) {
				// With displayRect IB 10, KB 30, LB 200 and MB 150, the frame is built from 6, 28,
				// 204, 154; bottom alignment gives 6, 26, 204, 152 instead.
				this.skin.QE(canvas, new DJ(displayRect.IB-4, displayRect.KB-2, displayRect.LB+4, displayRect.MB+4) , QL.A, this.tabControl.Alignment);
			} else {
				this.skin.QE(canvas, new DJ(displayRect.IB-4, displayRect.KB-4, displayRect.LB+4, displayRect.MB+2) , QL.A, this.tabControl.Alignment);
			}
			
			bool enabled=this.tabControl.Enabled;
			if (this.hasUpDown) {
				// The strip from LB-34 to LB, ItemSize.Height+4 tall (22 for a height of 18), goes
				// to canvas.CB before any tab is drawn.
				canvas.CB(new DJ((bounds.LB-34), bounds.KB, bounds.LB, bounds.KB+this.tabControl.ItemSize.Height+2+2));
			}
			System.Drawing.Rectangle tabRectangle;
			DJ tabRect;
			OL tabState;
			int selectedIndex=this.tabControl.SelectedIndex;
			for (int i=0;i<this.tabControl.TabCount;i++) {
				tabRectangle=this.tabControl.GetTabRect(i);
				tabRect=global::A.DJ.H(tabRectangle);
				// Unselected rectangles lose 1 from LB and MB; the selected one keeps full size
				// and is drawn last, so it overlaps its neighbours.
				tabRect.LB-=1;
				tabRect.MB-=1;
				if (tabRect.N(clipRect)) {
					if (selectedIndex!=i) {
						// A disabled control gives state D whatever the mouse does; otherwise B
						// when the rectangle holds mousePoint, else A.
						tabState=OL.A;
						if (!enabled) {
							tabState=OL.D;
						} else {
							if (tabRect.M(this.mousePoint)) {
								tabState=OL.B;
							}
						}
						DrawTab(canvas, tabRect, i, tabState);
					}
				}
			}
			
			// The selected tab is drawn without the clip test applied to the others.
			if (selectedIndex>=0&&selectedIndex<this.tabControl.TabCount) {
				tabRectangle=this.tabControl.GetTabRect(selectedIndex);
				tabRect=global::A.DJ.H(tabRectangle);
				DrawTab(canvas, tabRect, selectedIndex, OL.C);
			}
		}

		private void OnTabFontChanged(System.Object sender, System.EventArgs e) {
			if (this.tabFont!=null) {
				this.tabFont.Dispose();
				this.tabFont=null;
			}
			// Font has no == overload, so this is a reference test: a font equal in value to
			// DefaultFont but a different instance still gets its own FJ.
			if (this.tabControl.Font!=System.Windows.Forms.Control.DefaultFont) {
                this.tabFont=new FJ(this.tabControl.Font);
            }
		}

		private bool HasVisibleUpDown() {
			System.IntPtr upDown=System.IntPtr.Zero;
			if (!this.tabControl.Multiline) {
				// Multiline tab controls never show an up-down child, so the search runs only for
				// a single row.
				upDown=CD.D(this.OJ, System.IntPtr.Zero, "msctls_updown32", System.IntPtr.Zero);
				if (!upDown.Equals(System.IntPtr.Zero)) {
					return CD.zb(upDown);
				}
			}
			return false;
		}

		protected override void UJ(System.IntPtr handle) {
			base.UJ(handle);
			if (!this.MJ) {
				// Adds XM.BB to the value read with -16 and writes it back, only when MJ is false.
				int style=global::A.J.D(handle, -16);
				style=style|XM.BB;
				global::A.J.G(handle, -16, style);
			}
			if (this.tabControl.Font!=System.Windows.Forms.Control.DefaultFont) {
                this.tabFont=new FJ(this.tabControl.Font);
            }
			this.focused=this.tabControl.Focused;
			this.hasUpDown=this.HasVisibleUpDown();
			this.YJ();
		}

		protected override void VJ(System.IntPtr handle) {
			base.VJ(handle);
			if (this.tabFont!=null) {
				this.tabFont.Dispose();
				this.tabFont=null;
			}
			this.YJ();
		}

		private void DrawTab(QJ canvas, DJ bounds, int index, OL state) {
			// An index outside the tab range draws nothing, not even the tab background.
			if (index<0||index>=this.tabControl.TabCount) {
				return;
			}
			TabPage tabPage=this.tabControl.TabPages[index];
			DJ tabRect=bounds;
			TabAlignment tabAlignment=this.tabControl.Alignment;
			if (state!=OL.C) {
				HK position;
				// Unselected tabs near an edge get an end shape, e.g. with Width 300, HB 2 gives
				// F, LB 298 gives G, anything else E.
				if (tabRect.HB<4) {
					position=HK.F;
				} else {
					if (tabRect.LB>this.tabControl.Width-4) {
						position=HK.G;
					} else {
						position=HK.E;
					}
				}
				this.skin.PE(canvas, tabRect, position, state, tabAlignment);
			} else {
				if (tabAlignment==TabAlignment.Top) {
					// The selected tab grows by 2 on each side except the one facing the page for
					// Left and Right; its end shape needs exact edges, HB 0 or LB equal to Width.
					tabRect=new DJ(bounds.IB-2, bounds.KB-2, bounds.LB+2, bounds.MB+2);
				} else if (tabAlignment==TabAlignment.Bottom) {
					tabRect=new DJ(bounds.IB-2, bounds.KB-2, bounds.LB+2, bounds.MB+2);
				} else if (tabAlignment==TabAlignment.Left) {
					tabRect=new DJ(bounds.IB-2, bounds.KB-2, bounds.LB, bounds.MB+2);
				} else {
					tabRect=new DJ(bounds.IB, bounds.KB-2, bounds.LB+2, bounds.MB+2);
				}
				
				HK position;
				if (tabRect.HB==0) {
					position=HK.F;
				} else {
					if (tabRect.LB==this.tabControl.Width) {
						position=HK.G;
					} else {
						position=HK.E;
					}
				}
				this.skin.PE(canvas, tabRect, position, state, tabAlignment);
			}
				
			DJ textRect=tabRect;
			textRect.Q(0, 2);

			if (this.tabControl.ImageList!=null) {
				if (tabAlignment==TabAlignment.Top||tabAlignment==TabAlignment.Bottom) {
					int imageIndex=tabPage.ImageIndex;
					if (imageIndex<0) {
						// ImageIndex below 0 falls back to ImageKey; IndexOfKey returns -1 for an
						// unknown key, so no image is drawn.
						if (tabPage.ImageKey!=null) {
							imageIndex=this.tabControl.ImageList.Images.IndexOfKey(tabPage.ImageKey);
						}
					}
					if (imageIndex>=0) {
						System.Drawing.Size imageSize=this.tabControl.ImageList.ImageSize;
						// A 16 by 16 image gives a square of 20, moving the text start by 20;
						// Padding.X is added to LB after TB was read, so the text shift leaves it
						// out.
						DJ imageRect=new DJ(System.Math.Max(imageSize.Width, imageSize.Height)+4);
						textRect.IB+=imageRect.TB;
						imageRect.LB=imageRect.LB+this.tabControl.Padding.X;
						CD.O(this.tabControl.ImageList.Handle, imageIndex, canvas.JC, bounds.HB+(imageRect.TB-imageSize.Width)/2+2, bounds.JB+(bounds.UB-imageRect.UB)/2+3, 0);
					}
				}
			}
			
			uint format=33061u;
			// The extra flag is ORed in only when MJ is false and accelerators are hidden.
			if (!this.MJ&&this.hideAccelerators) {
				format|=1048576u;
			}
		    this.skin.NC(canvas, tabPage.Text, textRect, this.tabFont, format);
			
			// A second PC pass, with textRect moved by P(1, 1), runs only for the selected tab
			// while the control has focus and focus cues are shown.
			if (this.focused&&!this.hideFocus&&state==OL.C) {
				textRect.P(1, 1);
				this.skin.PC(canvas, tabPage.Text, textRect, this.tabFont, format);
			}
		}
	}
}
