/*
 * Skins a tab page's window. QJ sends WM_ERASEBKGND and WM_PRINTCLIENT to handlers that paint
 * through GN when DM is set. It also handles message 14592, whose LParam carries a GCHandle to a
 * BH paint request. GN draws the skin's tab background, a brush for a system color or a solid
 * color, then any background image. The original back color is captured at construction;
 * ApplySkinBackColor swaps in the skin's equivalent and RestoreBackColor puts it back, both driven
 * by UJ, VJ and the S interface.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AquaControlLibrary;

internal sealed class PN : NB, S
{
	private System.Windows.Forms.TabPage tabPage;

	private G skin;

	private Color originalBackColor;

	public override object GJ
	{
		get
		{
			return skin;
		}
		set
		{
			skin = (G)value;
			base.GJ = value;
		}
	}

	public PN(System.Windows.Forms.TabPage page)
		: base(page, new LH())
	{
		tabPage = page;
		originalBackColor = tabPage.BackColor;
	}

	protected override void QJ(ref System.Windows.Forms.Message m)
	{
		switch (m.Msg)
		{
		case 20:
			OnEraseBackground(ref m);
			break;
		case 792:
			OnPrintClient(ref m);
			break;
		case 14592:
			OnPaintBackgroundRequest(ref m);
			break;
		default:
			base.QJ(ref m);
			break;
		}
	}

	public override void FJ()
	{
		base.FJ();
		if (HJ)
		{
			ApplySkinBackColor();
		}
	}

	void S.BK()
	{
		ApplySkinBackColor();
	}

	void S.CK()
	{
		RestoreBackColor();
	}

	protected override void RJ(bool disposing)
	{
		if (disposing && !KJ)
		{
			tabPage = null;
			skin = null;
		}
		base.RJ(disposing);
	}

	private void HandlePaint(ref System.Windows.Forms.Message m)
	{
		if (m.WParam != System.IntPtr.Zero)
		{
			PaintTo(m.WParam);
			m.Result = System.IntPtr.Zero;
		}
		else
		{
			base.QJ(ref m);
		}
	}

	private void OnPaintBackgroundRequest(ref System.Windows.Forms.Message m)
	{
		System.Runtime.InteropServices.GCHandle gCHandle = (System.Runtime.InteropServices.GCHandle)m.LParam;
		BH request = gCHandle.Target as BH;
		if (request != null)
		{
			IP(request);
		}
		// Result is set to 1 even when the target is not a BH and nothing is painted.
		m.Result = new System.IntPtr(1);
	}

	private void OnPrintClient(ref System.Windows.Forms.Message m)
	{
		if (DM && m.WParam != System.IntPtr.Zero)
		{
			PaintTo(m.WParam);
			m.Result = System.IntPtr.Zero;
		}
		else
		{
			base.QJ(ref m);
		}
	}

	private void PaintTo(nint hdc)
	{
		DJ clientRect = J.Y(OJ);
		QJ canvas = skin.IB(clientRect.SB);
		GN(canvas, clientRect, clientRect);
		canvas.XB(hdc, clientRect);
	}

	private void OnEraseBackground(ref System.Windows.Forms.Message m)
	{
		if (DM && m.WParam != System.IntPtr.Zero)
		{
			nint hdc = m.WParam;
			CD.WB clipBox;
			CD.D(hdc, out clipBox);
			DJ clipRect = J.M(clipBox);
			// Only the clip box is drawn and copied, but GN receives the full client rectangle as
			// bounds so the background stays aligned.
			if (clipRect.J)
			{
				DJ clientRect = J.Y(m.HWnd);
				QJ canvas = skin.IB(clientRect.SB);
				canvas.BB(clipRect);
				GN(canvas, clientRect, clipRect);
				canvas.XB(hdc, clipRect);
			}
			// Returning 1 marks the background as erased, even when the clip box is empty.
			m.Result = new System.IntPtr(1);
			return;
		}
		base.QJ(ref m);
	}

	internal void GN(QJ canvas, DJ bounds, DJ clipRect)
	{
		TI backColor = new TI(tabPage.BackColor);
		// The default Control color, or TI.Y, gets the skin's tab background, drawn for the parent
		// TabControl's alignment or for Top when the parent is not a TabControl.
		if (backColor.GB == System.Drawing.KnownColor.Control || backColor.Y)
		{
			TabControl tabControl = tabPage.Parent as TabControl;
			if (tabControl != null)
			{
				skin.IC(canvas, bounds, clipRect, global::A.PL.A, tabControl.Alignment);
			}
			else
			{
				skin.IC(canvas, bounds, clipRect, global::A.PL.A, System.Windows.Forms.TabAlignment.Top);
			}
		}
		else if (backColor.FB)
		{
			// Other known system colors map to the skin's brush for that color.
			canvas.NB(clipRect, ((D)skin).KB(backColor.GB));
		}
		else
		{
			canvas.NB(clipRect, backColor);
		}
		if (tabPage.BackgroundImage != null)
		{
			// The background image is drawn over the display rectangle, anchored at its OB corner.
			DJ displayRect = DJ.H(tabPage.DisplayRectangle);
			AM(canvas, displayRect, clipRect, displayRect.OB);
		}
	}

	internal void IP(BH request)
	{
		if (DM)
		{
			DJ clientRect = J.Y(OJ);
			GN(request.G, clientRect, request.I);
		}
		else
		{
			// Without DM, WM_PRINTCLIENT (792) is sent to the page's window with the request
			// canvas's JC as WParam.
			CD.za(OJ, 792u, request.G.JC, new System.IntPtr(4));
		}
	}

	private void ApplySkinBackColor()
	{
		try
		{
			// Runs only when DM is false, skin.TB is true and the original color is a system
			// color; any exception from the assignment is swallowed.
			if (!DM && skin.TB && originalBackColor.IsSystemColor)
			{
				tabPage.BackColor = ((D)skin).JB(originalBackColor.ToKnownColor()).V();
			}
		}
		catch
		{
		}
	}

	private void RestoreBackColor()
	{
		try
		{
			if (!DM && skin.TB && originalBackColor.IsSystemColor)
			{
				tabPage.BackColor = originalBackColor;
			}
		}
		catch
		{
		}
	}

	protected override void UJ(System.IntPtr handle)
	{
		base.UJ(handle);
		ApplySkinBackColor();
		UL();
	}

	protected override void VJ(System.IntPtr handle)
	{
		base.VJ(handle);
		RestoreBackColor();
		UL();
	}

	protected override void EL(MH scrollBar)
	{
		if (XO)
		{
			YJ();
		}
		base.EL(scrollBar);
	}

	protected override void UK(KH layout)
	{
		base.UK(layout);
		int style = J.D(OJ, -16);
		// The window style read at index -16 decides which scroll bars the layout shows: 0x200000
		// for vertical and 0x100000 for horizontal.
		layout.JD.HE = (style & 0x200000) != 0;
		layout.HD.HE = (style & 0x100000) != 0;
		if (tabPage.BorderStyle == System.Windows.Forms.BorderStyle.FixedSingle)
		{
			// OD takes the system border width that matches the page's border style.
			layout.OD = System.Windows.Forms.SystemInformation.BorderSize.Width;
		}
		else if (tabPage.BorderStyle == System.Windows.Forms.BorderStyle.Fixed3D)
		{
			layout.OD = System.Windows.Forms.SystemInformation.Border3DSize.Width;
		}
		else
		{
			layout.OD = 0;
		}
	}

	protected override void SK(QJ canvas, DJ bounds, nint hdc)
	{
		if (tabPage.BorderStyle != System.Windows.Forms.BorderStyle.None)
		{
			// The border is drawn before the base paints the rest.
			skin.VB(canvas, bounds, tabPage.BorderStyle);
		}
		base.SK(canvas, bounds, hdc);
	}
}
