using System;
using System.Windows.Forms;
using System.Drawing;

namespace A {
	/// <summary>
	/// Provides a skinning engine for a native dialog window.
	/// </summary>
	internal sealed class TaskDialogProcessor : WindowProcessor {
		private DialogAppearance dap;

		/// <summary>
		/// Creates a new instance of the processor.
		/// </summary>
		/// <param name="Parent">Handle of the dialog window.</param>
		public TaskDialogProcessor(IntPtr Parent) : base(Parent) {
		}

		/// <summary>
		/// Creates a new instance for a dialog being created; its window style is not needed.
		/// </summary>
		public TaskDialogProcessor(IntPtr Parent, XG args) : this(Parent) {
		}

		#region Message Handlers
		protected override void ProcessMessage(ref NativeMessage msg) {
			switch (msg.Msg) {
				case (int)WindowsMessage.PAINT:
					this.WindowsMessage_WM_PAINT(ref msg); break;
				case (int)WindowsMessage.ERASEBKGND:
					this.WindowsMessage_WM_ERASEBKGND(ref msg); break;
				case (int)Functionality.MT_WM_CTLCOLOR:
					this.Functionality_MT_WM_CTLCOLOR(ref msg); break;
				default:
					base.ProcessMessage(ref msg);
					break;
			}
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.PAINT"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_PAINT(ref NativeMessage msg) {
			// First request the message from the original window.
			base.ProcessMessage(ref msg);

			IntPtr deviceContext = UnsafeNativeMethods.GetWindowDC(msg.HWnd);
			// Determine the image size.
			DisplayObject displayObject = JJCommon.GetWindowBounds(msg.HWnd);

			// Create a new canvas and paint the background on it.
			MemoryDisplayObject mem = this.dap.CreateGraphics(displayObject.Size);
			mem.FillRectangle(displayObject, this.dap.Background);

			// Copy the native drawing over the background, leaving out the default control color.
			int transparentColor = ColorTranslator.ToWin32(SystemColors.Control);
			// The copy reads the window DC and the canvas and DC are the same size, so the native
			// drawing keeps its position.
			UnsafeNativeMethods.TransparentBlt(mem.Hdc, 0, 0, displayObject.Width, displayObject.Height, deviceContext, 0, 0, displayObject.Width, displayObject.Height, transparentColor);

			mem.CopyTo(deviceContext, displayObject);
			UnsafeNativeMethods.ReleaseDC(msg.HWnd, deviceContext);
		}

		/// <summary>
		/// Handles the <see cref="WindowsMessage.ERASEBKGND"/> message.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void WindowsMessage_WM_ERASEBKGND(ref NativeMessage msg) {
			// Specify to Windows that we handled the message.
			msg.Result = new IntPtr(1);
		}

		/// <summary>
		/// Custom request handler to provide the colors of the child controls.
		/// </summary>
		/// <param name="msg">The message object.</param>
		private void Functionality_MT_WM_CTLCOLOR(ref NativeMessage msg) {
			// WParam is the child's DC; its colors are set, and the returned brush paints the
			// child's background.
			UnsafeNativeMethods.SetTextColor(msg.WParam, this.dap.ForeColor.Win32Color);
			UnsafeNativeMethods.SetBkColor(msg.WParam, this.dap.BackColor.Win32Color);
			msg.Result = this.dap.Background.BrushHandle;
		}
		#endregion

		public override object VisualProperties {
			get { return this.dap; }
			set { this.dap = (DialogAppearance)value; base.VisualProperties = value; }
		}

		protected override void DisposeVariables(bool release) {
			if (release) {
				if (base.IsDisposed == false) {
					this.dap = null;
				}
			}
			base.DisposeVariables(release);
		}

		internal override void Attach() {
			if (!this.IsAttached) {
				this.Subclass(this.Handle);
			}
		}

		protected override void OnAfterSkinChanged(IntPtr Parent) {
			base.OnAfterSkinChanged(Parent);
			// 21 = WM_SYSCOLORCHANGE
			UnsafeNativeMethods.SendMessage(Parent, 21u, 0, 0u);
			this.RegenerateNonClientArea();
		}
	}
}
