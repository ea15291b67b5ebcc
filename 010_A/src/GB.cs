/*
 * Keeps a ToolStrip drawn with the skin's renderer while the wrapped handle exists. UJ runs with a
 * new handle: it saves the strip's renderer, changes a non-system back color to Control, puts in
 * skin.FF when HJ is set and starts listening for RendererChanged. From then on, OnRendererChanged
 * undoes any renderer change made by other code. VJ stops listening and puts the saved renderer
 * back, and FJ reapplies the skin renderer on demand.
 */
namespace A
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	internal sealed class GB : L
	{
		private ToolStripRenderer originalRenderer;
		private DF skin;
		private ToolStrip toolStrip;
		private bool updatingRenderer;

		public GB(ToolStrip strip) : base(strip)
		{
			this.toolStrip = strip;
		}

		public override Object GJ {
			get { return this.skin; }
			set
			{
				this.skin = (DF) value;
				base.GJ = value;
			}
		}

		public override void FJ()
		{
			base.FJ();
			if ((this.toolStrip != null) && this.HJ) {
				this.toolStrip.Renderer = this.skin.FF;
				this.toolStrip.Refresh();
			}
		}

		public override Boolean IJ {
			get { return true; }
		}

		public override Boolean WJ {
			get { return false; }
		}

		protected override void RJ(Boolean disposing)
		{
			if (disposing && !this.KJ) {
				this.toolStrip.RendererChanged -= new EventHandler(this.OnRendererChanged);
				this.originalRenderer = null;
				this.toolStrip = null;
				this.skin = null;
			}
			base.RJ(disposing);
		}

		private void OnRendererChanged(object sender, EventArgs e)
		{
			// Setting Renderer below raises RendererChanged again; this flag makes that nested
			// call return at once instead of recursing.
			if (!updatingRenderer)
			{
				CD.G(this.OJ, IntPtr.Zero);
				if (this.toolStrip.IsHandleCreated)
				{
					CD.D(this.OJ, IntPtr.Zero, IntPtr.Zero, 264);
				}
				updatingRenderer = true;
				this.toolStrip.Renderer = this.skin.FF;
				updatingRenderer = false;
			}
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			this.originalRenderer = this.toolStrip.Renderer;
			if (this.toolStrip != null || this.toolStrip is StatusStrip || this.toolStrip is MenuStrip)
			{
				if (!this.toolStrip.BackColor.IsSystemColor)
				{
					this.toolStrip.BackColor = Color.FromKnownColor(KnownColor.Control);
				}
			}
			if ((this.skin != null) && this.HJ)
			{
				this.toolStrip.Renderer = this.skin.FF;
			}
			this.toolStrip.RendererChanged += new EventHandler(this.OnRendererChanged);
			this.toolStrip.Refresh();
		}

		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			this.toolStrip.RendererChanged -= new EventHandler(this.OnRendererChanged);
			// Stays null if UJ never ran, and then the strip keeps whatever renderer it has.
			if (this.originalRenderer != null) {
				this.toolStrip.Renderer = this.originalRenderer;
			}
			this.toolStrip.Refresh();
		}
	}
}
