/*
 * Wraps a native window by handle and answers three messages itself: paint, which fills the clip
 * area with the skin's AC value; 78, which runs PL and then fills custom-draw items with the same
 * value; and 14597, which always answers 1.
 */
using System;
namespace A {
	internal sealed class YM: a {
		private ZE skin;
		
		public YM(System.IntPtr handle) : base(handle) {
		}

		protected override void QJ(ref a.N message) {
			switch (message.ac) {
				case 15:
					WmPaint(ref message);
					return;

				case 78:
					this.WmNotify(ref message);
					return;

				case 14597:
					this.WmQueryHandled(ref message);
					return;

				default:
					base.QJ(ref message);
					return;
			}
		}

		private void WmPaint(ref a.N message) {
			CD.KC paintStruct;
			// CD.A and CD.yq bracket the paint, and CD.yq runs even when clipRect.J is false.
			System.IntPtr hdc=CD.A(message.A, out paintStruct);
			DJ clipRect=J.M(paintStruct.fr);
			if (clipRect.J) {
				DJ bounds=J.Y(message.A);
				QJ canvas=this.skin.IB(bounds.SB);

				canvas.Y(hdc);
				canvas.NB(clipRect, this.skin.AC);
				canvas.Z(hdc);
			}
			CD.yq(message.A, ref paintStruct);
			message.D=System.IntPtr.Zero;
		}

		private void WmNotify(ref a.N message) {
			this.PL(ref message);
			CD.TC header=(CD.TC)System.Runtime.InteropServices.Marshal.PtrToStructure(message.B, typeof(CD.TC));
			// Only a header with hc -12 and a non-zero A field reaches NotifyCustomDraw, after PL
			// has already handled the message.
			if (header.hc==-12&&!header.A.Equals(System.IntPtr.Zero)) {
				this.NotifyCustomDraw(ref message);
			}
		}

		private void NotifyCustomDraw(ref a.N message) {
			CD.TC header=(CD.TC)System.Runtime.InteropServices.Marshal.PtrToStructure(message.B, typeof(CD.TC));
			if (header.hc==-12) {
				CD.UC customDraw=(CD.UC)System.Runtime.InteropServices.Marshal.PtrToStructure(message.B, typeof(CD.UC));
				// Fills only when hd is 1, he is non-zero and hf.A is non-zero; all three must
				// hold.
				if (customDraw.hd==1) {
					if (!customDraw.he.Equals(System.IntPtr.Zero)) {
						if (customDraw.hf.A != 0) {
							CD.A(customDraw.he, ref customDraw.hf, this.skin.AC.H);
						}
					}
				}
			}
		}

		private void WmQueryHandled(ref a.N message) {
			message.D=new System.IntPtr((int)1);
		}
		
		public override object GJ {
			get {
				return this.skin;
			}
			set {
				// The cast throws for a value that is not a ZE before base.GJ is updated.
				this.skin=(ZE)value;
				base.GJ=value;
			}
		}

		protected override void RJ(bool disposing) {
			if (disposing) {
				if (!this.KJ) {
					this.skin=null;
				}
			}
			base.RJ(disposing);
		}
		
		protected override void UJ(System.IntPtr handle) {
			base.UJ(handle);
		}
	}
}
