/*
 * Skins the frame of a generic Control. UK reads the window styles to record which scroll bars are
 * shown and which border kind to draw. SK draws that border through the F skin, and EL writes a
 * scroll bar's visibility back into the style bits. While MJ is true, every message goes only to
 * PL.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace A {
  internal sealed class JG: NB {
    private const int WM_PAINT = 15;
    private const int WM_NCCALCSIZE = 131;
    private const int RecalculateFrameMessage = 14603;
    private const int GWL_STYLE = -16;
    private const int GWL_EXSTYLE = -20;
    private Control control;
    private F skin;
    private GH borderStyle;

    public JG(Control control): base(control, new LH()) {
      this.control = control;
    }

    protected override void QJ(ref Message m) {
      if (MJ) {
        PL(ref m);
        return;
      }
      switch (m.Msg) {
        case WM_PAINT:
          WmPaint(ref m);
          break;
        case RecalculateFrameMessage:
          RecalculateFrame(ref m);
          break;
        case WM_NCCALCSIZE:
          WmNcCalcSize(ref m);
          break;
        default:
          base.QJ(ref m);
          break;
      }
    }

    /// <summary>
    /// The window rectangle is read before PL runs. TK then derives the client rectangle from its
    /// size, it is offset by window.HB and window.JB, and it is written over whatever PL left in
    /// LParam.
    /// </summary>
    private void WmNcCalcSize(ref Message m) {
      CD.EC parameters = new CD.EC();
      parameters.A = (CD.WB)Marshal.PtrToStructure(m.LParam, typeof(CD.WB));
      PL(ref m);
      DJ window = J.M(parameters.A);
      DJ size = new DJ(window.TB, window.UB);
      DJ client = size;
      TK(size, ref client);
      client.U(window.HB, window.JB);
      parameters.A = J.N(client);
      Marshal.StructureToPtr(parameters.A, m.LParam, false);
      m.Result = (IntPtr)1536;
    }

    /// <summary>
    /// The value MI.Z returns is restored in finally, even if PL throws.
    /// </summary>
    private void WmPaint(ref Message m) {
      AI previous = AI.A;
      try {
        previous = MI.Z(AI.DB, true);
        PL(ref m);
      }
      finally {
        MI.AB(previous);
      }
    }

    private void RecalculateFrame(ref Message m) {
      DJ client = DJ.H(control.ClientRectangle);
      TK(DJ.H(control.Bounds), ref client);
      SL();
    }

    public override void FJ() {
      base.FJ();
      if (HJ) {
        UL();
      }
    }

    public override bool LJ {
      get { return true; }
    }

    public override object GJ {
      get { return skin; }
      set {
        skin = (F) value;
        base.GJ = value;
      }
    }

    protected override void RJ(bool disposing) {
      if (disposing && !KJ) {
        control = null;
        skin = null;
      }
      base.RJ(disposing);
    }

    protected override void UJ(IntPtr handle) {
      base.UJ(handle);
      MI.X(this);
      UL();
    }

    protected override void VJ(IntPtr handle) {
      base.VJ(handle);
      MI.Y(this);
      UL();
    }

    protected override void UK(KH info) {
      base.UK(info);
      // 2097152 and 1048576 are the same values as YG's WS_VSCROLL and WS_HSCROLL. Border tests
      // run in order, so style bit 8388608 wins over either extended bit. info.OD gets 1, 2, 1 or
      // 0 together with GH.B, C, D or A.
      int style = J.D(OJ, GWL_STYLE);
      int exStyle = J.D(OJ, GWL_EXSTYLE);
      info.JD.HE = (style & 2097152) != 0;
      info.HD.HE = (style & 1048576) != 0;
      if ((style & 8388608) != 0) {
        borderStyle = GH.B;
        info.OD = 1;
      }
      else if ((exStyle & 512) != 0) {
        borderStyle = GH.C;
        info.OD = 2;
      }
      else if ((exStyle & 131072) != 0) {
        borderStyle = GH.D;
        info.OD = 1;
      }
      else {
        borderStyle = GH.A;
        info.OD = 0;
      }
    }

    protected override void SK(QJ canvas, DJ bounds, IntPtr hdc) {
      if (borderStyle != GH.A) {
        skin.VB(canvas, bounds, borderStyle);
      }
      base.SK(canvas, bounds, hdc);
    }

    /// <summary>
    /// Skipped while XO is true. A bar counts as visible when VD is positive and not above UD, e.g.
    /// VD 5 with UD 10. The style bit is rewritten and UL called only when that differs from
    /// bar.HE.
    /// </summary>
    protected override void EL(MH bar) {
      if (!XO) {
        bool visible = bar.VD > 0 && !(bar.VD > bar.UD);
        if (visible != bar.HE) {
          bar.HE = visible;
          int flag = bar.SD == SG.B ? 2097152 : 1048576;
          int style = J.D(OJ, GWL_STYLE);
          if (visible) {
            style|= flag;
          }
          else {
            style&= ~flag;
          }
          J.G(OJ, GWL_STYLE, style);
          UL();
        }
      }
    }
  }
}
