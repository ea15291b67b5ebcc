/*
 * Skins a ProgressBar by drawing it on an off-screen canvas. Paint messages go to PaintControl,
 * which fills a bar sized from Value or, in marquee style, draws a 40-wide block at marqueeOffset.
 * marqueeOffset advances by skin.TE on PBM_SETPOS and on each WM_TIMER carrying id 8964; that id
 * is given to CD.G in UJ and on PBM_SETMARQUEE.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace A {
  internal sealed class IG: L {
    private const int MarqueeTimerId = 8964;
    private const int MarqueeBlockWidth = 40;
    private const int WM_PAINT = 15;
    private const int WM_ERASEBKGND = 20;
    private const int WM_NCCALCSIZE = 131;
    private const int WM_TIMER = 275;
    private const int WM_PRINTCLIENT = 792;
    private const int PBM_SETPOS = 1026;
    private const int PBM_SETMARQUEE = 1034;
    private ProgressBar progressBar;
    private YE skin;
    private int marqueeOffset;

    public IG(ProgressBar control): base(control) {
      progressBar = control;
    }

    protected override void QJ(ref Message m) {
      switch (m.Msg) {
        case WM_PAINT: WmPaint(ref m);
          break;
        case WM_ERASEBKGND: WmEraseBackground(ref m);
          break;
        case WM_NCCALCSIZE: WmNcCalcSize(ref m);
          break;
        case WM_PRINTCLIENT: WmPrintClient(ref m);
          break;
        case WM_TIMER: WmTimer(ref m);
          break;
        case PBM_SETPOS: PbmSetPos(ref m);
          break;
        case PBM_SETMARQUEE: PbmSetMarquee(ref m);
          break;
        default: base.QJ(ref m);
          break;
      }
    }

    private void WmPaint(ref Message m) {
      if (m.WParam != IntPtr.Zero) {
        PaintTo(m.WParam);
      }
      else {
        if (FM) {
          PL(ref m);
        }
        IntPtr hdc = CD.A(m.HWnd, out CD.KC ps);
        DJ clip = J.M(ps.fr);
        if (clip.J) {
          DJ bounds = J.Y(m.HWnd);
          QJ canvas = skin.IB(bounds.SB);
          PaintControl(canvas, bounds, clip);
          canvas.XB(hdc, clip);
        }
        CD.yq(m.HWnd, ref ps);
      }
      m.Result = IntPtr.Zero;
    }

    private void WmPrintClient(ref Message m) {
      IntPtr hdc = m.WParam;
      if (hdc != IntPtr.Zero) {
        PaintTo(hdc);
      }
      m.Result = IntPtr.Zero;
    }

    private void PaintTo(IntPtr hdc) {
      DJ bounds = J.Y(OJ);
      QJ canvas = skin.IB(bounds.SB);
      PaintControl(canvas, bounds, bounds);
      canvas.XB(hdc, bounds);
    }

    private void WmEraseBackground(ref Message m) {
      m.Result = (IntPtr)1;
    }

    /// <summary>
    /// In marquee style YJ is not called here; the next matching WM_TIMER calls it.
    /// </summary>
    private void PbmSetPos(ref Message m) {
      if (progressBar.Style == ProgressBarStyle.Marquee) {
        marqueeOffset+= skin.TE;
      }
      if (progressBar.Style != ProgressBarStyle.Marquee) {
        YJ();
      }
      base.QJ(ref m);
    }

    /// <summary>
    /// base.QJ handles the message first. A non-zero WParam enables the marquee, and J.p(LParam) is
    /// the interval passed to CD.G. CD.A with the same id is called whether or not the marquee is
    /// enabled.
    /// </summary>
    private void PbmSetMarquee(ref Message m) {
      base.QJ(ref m);
      bool enable = m.WParam != IntPtr.Zero;
      int speed = J.p(m.LParam);
      marqueeOffset = 0;
      CD.A(OJ, new UIntPtr(MarqueeTimerId));
      if (enable) {
        marqueeOffset = 0;
        CD.G(OJ, new UIntPtr(MarqueeTimerId), speed, IntPtr.Zero);
      }
    }

    /// <summary>
    /// The structure is read only when WParam is non-zero and is written back unchanged. The result
    /// 1536 is set on every call, and base.QJ never sees this message.
    /// </summary>
    private void WmNcCalcSize(ref Message m) {
      CD.EC parameters = new CD.EC();
      if (m.WParam != IntPtr.Zero) {
        parameters = (CD.EC)Marshal.PtrToStructure(m.LParam, typeof(CD.EC));
        Marshal.StructureToPtr(parameters, m.LParam, false);
      }
      m.Result = (IntPtr)1536;
    }

    private void WmTimer(ref Message m) {
      int timerId = J.p(m.WParam);
      if (timerId == IG.MarqueeTimerId) {
        marqueeOffset+= skin.TE;
        YJ();
      }
      else {
        base.QJ(ref m);
      }
    }

    public override void FJ() {
      base.FJ();
      if (HJ) {
        UL();
      }
    }

    public override object GJ {
      get { return skin; }
      set {
        skin = (YE) value;
        base.GJ = value;
      }
    }

    protected override void RJ(bool disposing) {
      if (disposing && !KJ) {
        skin = null;
        progressBar = null;
      }
      base.RJ(disposing);
    }

    /// <summary>
    /// Bar width is max(0, Value - Minimum) / (Maximum - Minimum) times inner.TB + 1, rounded. For
    /// example, range 0..100 at 25 with inner.TB 199 gives round(0.25 * 200) = 50. Maximum &lt;=
    /// Minimum draws no bar and avoids dividing by zero.
    /// </summary>
    private void PaintControl(QJ canvas, DJ bounds, DJ clip) {
      skin.RE(canvas, bounds, global::A.YJ.A, FL.A);
      DJ inner = bounds;
      inner.Q(skin.CC);
      canvas.EB(inner);
      if (progressBar.Style != ProgressBarStyle.Marquee) {
        if (progressBar.Maximum > progressBar.Minimum) {
          float ratio = (float) System.Math.Max(0, progressBar.Value - progressBar.Minimum) / (progressBar.Maximum - progressBar.Minimum);
          DJ bar = inner;
          bar.TB = (int) System.Math.Round(ratio * (bar.TB + 1));
          if (bar.TB > 0) {
            skin.SE(canvas, bar, global::A.YJ.C, FL.A);
          }
        }
      }
      else {
        DJ block = inner;
        block.TB = IG.MarqueeBlockWidth;
        // The offset wraps by one inner.TB once it passes it, and the block is drawn with the
        // canvas shifted by FB and then shifted back. If the block runs past inner.TB, a second
        // piece is drawn from marqueeOffset + 40 - inner.TB, e.g. 180 + 40 - 200 = 20.
        if (marqueeOffset > inner.TB) {
          marqueeOffset-= inner.TB;
        }
        canvas.FB(marqueeOffset, 0);
        skin.SE(canvas, block, global::A.YJ.C, FL.A);
        canvas.FB(-marqueeOffset, 0);
        if (marqueeOffset + block.TB > inner.TB) {
          skin.SE(canvas, new DJ(inner.OB, marqueeOffset + block.TB - inner.TB, inner.UB), global::A.YJ.C, FL.A);
        }
      }
    }

    /// <summary>
    /// CD.G gets the marquee id and MarqueeAnimationSpeed only in marquee style, and VJ hands the
    /// same id to CD.A for that style.
    /// </summary>
    protected override void UJ(IntPtr handle) {
      base.UJ(handle);
      if (progressBar.Style == ProgressBarStyle.Marquee) {
        CD.G(handle, new UIntPtr(MarqueeTimerId), progressBar.MarqueeAnimationSpeed, IntPtr.Zero);
      }
      UL();
    }

    protected override void VJ(IntPtr handle) {
      base.VJ(handle);
      if (progressBar.Style == ProgressBarStyle.Marquee) {
        CD.A(handle, new UIntPtr(MarqueeTimerId));
      }
      UL();
    }
  }
}
