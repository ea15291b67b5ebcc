/*
 * Subclasses an up-down control's window to skin it. QJ routes WM_PAINT, WM_CTLCOLOREDIT,
 * WM_CTLCOLORSTATIC, WM_NCCALCSIZE and WM_NCPAINT to the handlers below and passes every other
 * message to the base. The color handlers set text and background colors on the supplied device
 * context and return a brush handle, taken from the skin or from DQ. DQ caches one brush for
 * custom colors. The skin assigned through GJ supplies the themed colors and draws the border.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AquaControlLibrary;

internal sealed class ON : L
{
	private System.Windows.Forms.UpDownBase upDown;

	private E skin;

	/// <summary>
	/// Cached brush for a custom background color; it is owned here and disposed either when it is
	/// replaced in DQ or when this object is disposed.
	/// </summary>
	private GJ backgroundBrush;

	public override bool LJ => true;

	public override object GJ
	{
		get
		{
			return skin;
		}
		set
		{
			skin = (E)value;
			base.GJ = value;
		}
	}

	public ON(System.Windows.Forms.UpDownBase upDownControl)
		: base(upDownControl)
	{
		upDown = upDownControl;
	}

	protected override void QJ(ref System.Windows.Forms.Message m)
	{
		int msg = m.Msg;
		if (msg != 15)
		{
			if (msg != 307)
			{
				if (msg != 312)
				{
					switch (msg)
					{
					default:
						base.QJ(ref m);
						return;
					case 131:
						AdjustClientArea(ref m);
						return;
					case 133:
						PaintBorder(ref m);
						return;
					}
				}
				OnCtlColorStatic(ref m);
			}
			else
			{
				OnCtlColorEdit(ref m);
			}
		}
		else
		{
			PaintClient(ref m);
		}
	}

	protected override void RJ(bool disposing)
	{
		if (disposing && !KJ)
		{
			if (backgroundBrush != null)
			{
				backgroundBrush.Dispose();
			}
			skin = null;
			upDown = null;
			backgroundBrush = null;
		}
		base.RJ(disposing);
	}

	private void FillBackground(QJ canvas, DJ clientRect, DJ paintRect)
	{
		if (upDown.Enabled && !upDown.ReadOnly)
		{
			canvas.NB(paintRect, skin.AC);
		}
		else
		{
			canvas.NB(paintRect, skin.BC);
		}
	}

	protected override void UJ(nint handle)
	{
		base.UJ(handle);
		// When the up-down has a Tag, that Tag is copied onto each child control before UL runs.
		if (upDown.Tag != null)
		{
			for (int i = 0; i < upDown.Controls.Count; i++)
			{
				upDown.Controls[i].Tag = upDown.Tag;
			}
		}
		UL();
	}

	protected override void VJ(nint handle)
	{
		base.VJ(handle);
		UL();
	}

	public GJ DQ(TI color)
	{
		// Returns null when color.X is true. Otherwise it keeps a single brush and replaces it
		// only when TI.U reports true for the new color and the cached brush's G, so repeated
		// messages reuse the same handle.
		if (color.X)
		{
			return null;
		}
		if (backgroundBrush == null)
		{
			backgroundBrush = new GJ(color);
		}
		else if (TI.U(color, backgroundBrush.G))
		{
			backgroundBrush.Dispose();
			backgroundBrush = new GJ(color);
		}
		return backgroundBrush;
	}

	private void PaintClient(ref System.Windows.Forms.Message m)
	{
		CD.KC paintStruct;
		nint hdc = CD.A(m.HWnd, out paintStruct);
		DJ paintRect = J.M(paintStruct.fr);
		// Drawing is skipped when paintRect.J is false, but CD.yq still receives the paint
		// structure in either case.
		if (paintRect.J)
		{
			DJ clientRect = J.Y(m.HWnd);
			QJ canvas = skin.IB(paintRect.SB);
			canvas.Y(hdc);
			FillBackground(canvas, clientRect, paintRect);
			canvas.Z(hdc);
		}
		CD.yq(m.HWnd, ref paintStruct);
		m.Result = System.IntPtr.Zero;
	}

	private void PaintBorder(ref System.Windows.Forms.Message m)
	{
		// With no border there is nothing to draw, so PL handles the message instead.
		if (upDown.BorderStyle == System.Windows.Forms.BorderStyle.None)
		{
			PL(ref m);
			return;
		}
		nint hdc = CD.A(m.HWnd, System.IntPtr.Zero, 3u);
		DJ windowRect = J.V(m.HWnd);
		DJ clientRect = J.X(m.HWnd);
		EJ origin = windowRect.OB;
		// Both rectangles are shifted so the window's top-left becomes 0,0, the space of the
		// canvas sized to the window; origin is kept so they can be shifted back for CM.
		clientRect.U(-windowRect.HB, -windowRect.JB);
		windowRect.U(-windowRect.HB, -windowRect.JB);
		QJ canvas = skin.IB(windowRect.SB);
		CD.J(hdc, clientRect.IB, clientRect.KB, clientRect.LB, clientRect.MB);
		skin.VB(canvas, windowRect, global::A.TL.A);
		canvas.XB(hdc);
		CD.zi(hdc, System.IntPtr.Zero);
		CD.F(m.HWnd, hdc);
		if (CM != null)
		{
			windowRect.U(origin.N, origin.O);
			clientRect.U(origin.N, origin.O);
			CM.G(windowRect, clientRect);
		}
		m.Result = System.IntPtr.Zero;
	}

	private void OnCtlColorStatic(ref System.Windows.Forms.Message m)
	{
		TI foreColor = new TI(upDown.ForeColor);
		TI backColor = new TI(upDown.BackColor);
		nint hdc = m.WParam;
		// For a disabled control only the background is set; a Window back color uses the skin's
		// ZB color and BC brush.
		if (!upDown.Enabled)
		{
			if (backColor.GB == System.Drawing.KnownColor.Window)
			{
				CD.P(hdc, skin.ZB.Z);
				m.Result = skin.BC.H;
			}
			else if (backColor.FB)
			{
				CD.P(hdc, ((D)skin).JB(backColor.GB).Z);
				m.Result = ((D)skin).KB(backColor.GB).H;
			}
			else
			{
				CD.P(hdc, backColor.Z);
				m.Result = DQ(backColor).H;
			}
		}
		else
		{
			if (!upDown.ReadOnly)
			{
				// An enabled, editable control returns here without setting Result and without
				// calling the base handler.
				return;
			}
			if (foreColor.GB == System.Drawing.KnownColor.WindowText)
			{
				CD.Q(hdc, skin.XB.Z);
			}
			else if (foreColor.FB)
			{
				CD.Q(hdc, ((D)skin).JB(foreColor.GB).Z);
			}
			else
			{
				CD.Q(hdc, foreColor.Z);
			}
			if (backColor.GB == System.Drawing.KnownColor.Window)
			{
				CD.P(hdc, skin.ZB.Z);
				m.Result = skin.BC.H;
			}
			else if (backColor.FB)
			{
				CD.P(hdc, ((D)skin).JB(backColor.GB).Z);
				// A read-only control with a known system back color still returns the skin's BC
				// brush, not a KB brush.
				m.Result = skin.BC.H;
			}
			else
			{
				CD.P(hdc, backColor.Z);
				m.Result = DQ(backColor).H;
			}
		}
	}

	private void OnCtlColorEdit(ref System.Windows.Forms.Message m)
	{
		nint hdc = m.WParam;
		TI foreColor = new TI(upDown.ForeColor);
		TI backColor = new TI(upDown.BackColor);
		if (foreColor.GB == System.Drawing.KnownColor.WindowText)
		{
			CD.Q(hdc, skin.XB.Z);
		}
		else if (foreColor.FB)
		{
			CD.Q(hdc, ((D)skin).JB(foreColor.GB).Z);
		}
		else
		{
			CD.Q(hdc, foreColor.Z);
		}
		// A Window back color maps to the skin's YB color and AC brush, the same brush
		// FillBackground uses for editable controls.
		if (backColor.GB == System.Drawing.KnownColor.Window)
		{
			CD.P(hdc, skin.YB.Z);
			m.Result = skin.AC.H;
		}
		else if (backColor.FB)
		{
			CD.P(hdc, ((D)skin).JB(backColor.GB).Z);
			m.Result = ((D)skin).KB(backColor.GB).H;
		}
		else
		{
			CD.P(hdc, backColor.Z);
			m.Result = DQ(backColor).H;
		}
	}

	private void AdjustClientArea(ref System.Windows.Forms.Message m)
	{
		if (upDown.BorderStyle == System.Windows.Forms.BorderStyle.None)
		{
			PL(ref m);
			return;
		}
		CD.EC sizeParams = default(CD.EC);
		sizeParams.A = (CD.WB)Marshal.PtrToStructure(m.LParam, typeof(CD.WB));
		DJ rect = J.M(sizeParams.A);
		// The first rectangle read from LParam is adjusted by P(-1, -1) and written back into the
		// same memory, where the system reads the new client area; Result is then set to 1536.
		rect.P(-1, -1);
		sizeParams.A = J.N(rect);
		Marshal.StructureToPtr((object)sizeParams.A, m.LParam, false);
		m.Result = new System.IntPtr(1536);
	}

	public override void FJ()
	{
		base.FJ();
		if (HJ)
		{
			UL();
		}
	}
}
