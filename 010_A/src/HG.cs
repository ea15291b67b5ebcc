/*
 * Skins a RadioButton by taking over its window messages. Paint, erase, focus, UI-state and mouse
 * messages go to handlers that track hover and press in mouseState and keep the focus and
 * accelerator flags. PaintControl then draws the background, check glyph or button face, image,
 * text and focus cue through the JE skin onto an off-screen canvas. UJ and VJ bracket the handle's
 * life: UJ builds the font wrapper and swaps skin colors into FlatAppearance, and VJ disposes the
 * wrapper and puts the saved colors back.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A {
  internal sealed class HG: L, R {
    private const int PressedState = 2;
    private const int HoverPressedState = 3;
    private const int WM_MOVE = 3;
    private const int WM_SETFOCUS = 7;
    private const int WM_KILLFOCUS = 8;
    private const int WM_PAINT = 15;
    private const int WM_ERASEBKGND = 20;
    private const int BM_SETSTATE = 243;
    private const int WM_UPDATEUISTATE = 296;
    private const int WM_MOUSEMOVE = 512;
    private const int WM_LBUTTONDOWN = 513;
    private const int WM_LBUTTONUP = 514;
    private const int WM_LBUTTONDBLCLK = 515;
    private const int WM_MOUSELEAVE = 675;
    private const int WM_PRINTCLIENT = 792;
    private const uint WM_CHANGEUISTATE = 295;
    private const int UIS_SET = 1;
    private const int UIS_CLEAR = 2;
    private const int UISF_HIDEFOCUS = 1;
    private const int UISF_HIDEACCEL = 2;
    private RadioButton radioButton;
    private Control backgroundHost;
    private JE skin;
    private LG mouseState;
    private FJ textFont;
    private Color savedBorderColor, savedMouseDownBackColor, savedMouseOverBackColor, savedCheckedBackColor;
    private bool hideAccelerators = true;
    private bool hideFocus = false;
    private bool uiStateInitialized;
    private bool focused;
    private bool trackingMouse;

    public HG(RadioButton owner): base(owner) {
      radioButton = owner;
      radioButton.FontChanged+= OnFontChanged;
    }

    /// <summary>
    /// While MJ is true, focus, state and mouse messages go straight to base.QJ, so mouseState and
    /// focused stop changing. Paint, erase, move and UI-state messages still take the skinned path.
    /// A double-click is handled as a press.
    /// </summary>
    protected override void QJ(ref Message m) {
      switch (m.Msg) {
        case WM_SETFOCUS:
        case WM_KILLFOCUS:
        case BM_SETSTATE:
        case WM_MOUSEMOVE:
        case WM_LBUTTONDOWN:
        case WM_LBUTTONUP:
        case WM_LBUTTONDBLCLK:
        case WM_MOUSELEAVE:
          if (MJ) {
            base.QJ(ref m);
            return;
          }
          break;
      }
      switch (m.Msg) {
        case WM_PAINT: WmPaint(ref m);
          break;
        case WM_ERASEBKGND: WmEraseBackground(ref m);
          break;
        case WM_MOVE: WmMove(ref m);
          break;
        case WM_UPDATEUISTATE: WmUpdateUiState(ref m);
          break;
        case WM_SETFOCUS: WmSetFocus(ref m);
          break;
        case WM_KILLFOCUS: WmKillFocus(ref m);
          break;
        case WM_MOUSEMOVE: WmMouseMove(ref m);
          break;
        case WM_LBUTTONUP: WmLButtonUp(ref m);
          break;
        case WM_LBUTTONDOWN: WmLButtonDown(ref m);
          break;
        case WM_LBUTTONDBLCLK: WmLButtonDown(ref m);
          break;
        case WM_PRINTCLIENT: WmPrintClient(ref m);
          break;
        case WM_MOUSELEAVE: WmMouseLeave(ref m);
          break;
        default: base.QJ(ref m);
          break;
      }
    }

    /// <summary>
    /// There are three paths. Flat styles go only through PL. A non-zero WParam is handed to
    /// PaintTo as the target. Otherwise the clip comes from the structure filled between CD.A and
    /// CD.yq, nothing is drawn when clip.J is false, and CM, when set, gets the same clip
    /// afterwards.
    /// </summary>
    private void WmPaint(ref Message m) {
      CD.KC ps;
      if (UsesFlatStyle()) {
        PL(ref m);
      }
      else if (m.WParam != IntPtr.Zero) {
        PaintTo(m.WParam);
      }
      else {
        if (FM) {
          PL(ref m);
        }
        IntPtr hdc = CD.A(m.HWnd, out ps);
        DJ clip = J.M(ps.fr);
        if (clip.J) {
          DJ bounds = J.Y(m.HWnd);
          QJ canvas = skin.IB(bounds.SB);
          canvas.BB(clip);
          PaintControl(canvas, bounds, clip);
          canvas.XB(hdc, clip);
        }
        CD.yq(m.HWnd, ref ps);
        if (CM != null) {
          CM.G(clip);
        }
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

    /// <summary>
    /// Returning 1 reports the background as erased, so the default erase does not run;
    /// PaintControl fills the background itself.
    /// </summary>
    private void WmEraseBackground(ref Message m) {
      m.Result = (IntPtr)1;
    }

    private void WmMove(ref Message m) {
      base.QJ(ref m);
      YJ();
    }

    /// <summary>
    /// Keeps hideAccelerators and hideFocus in step with UISF_HIDEACCEL and UISF_HIDEFOCUS under
    /// UIS_SET or UIS_CLEAR. Other actions leave both flags unchanged, and the message still
    /// reaches base.QJ.
    /// </summary>
    private void WmUpdateUiState(ref Message m) {
      int action = J.K(m.WParam);
      int flags = J.L(m.WParam);
      if (action == UIS_SET) {
        if ((flags & UISF_HIDEACCEL) != 0) {
          hideAccelerators = true;
        }
        if ((flags & UISF_HIDEFOCUS) != 0) {
          hideFocus = true;
        }
      }
      else if (action == UIS_CLEAR) {
        if ((flags & UISF_HIDEACCEL) != 0) {
          hideAccelerators = false;
        }
        if ((flags & UISF_HIDEFOCUS) != 0) {
          hideFocus = false;
        }
      }
      base.QJ(ref m);
    }

    private void DefaultAndUpdate(ref Message m) {
      base.QJ(ref m);
      ZJ();
    }

    private void TrackButtonState(ref Message m) {
      base.QJ(ref m);
      if (J.p(m.WParam) == 1) {
        mouseState|= LG.C;
      }
      else {
        mouseState&= ~LG.C;
      }
      ZJ();
    }

    private void WmSetFocus(ref Message m) {
      base.QJ(ref m);
      focused = true;
    }

    private void WmKillFocus(ref Message m) {
      base.QJ(ref m);
      focused = false;
    }

    /// <summary>
    /// Only the first move after a leave sets mouseState. It becomes hover, plus pressed when bit 0
    /// of J.p(WParam) is set, so a drag that re-enters shows as pressed. trackingMouse limits
    /// VL(2u) to one call until WM_MOUSELEAVE clears it.
    /// </summary>
    private void WmMouseMove(ref Message m) {
      base.QJ(ref m);
      if (mouseState == 0) {
        mouseState = LG.B;
        if ((J.p(m.WParam) & 1) != 0) {
          mouseState|= LG.C;
        }
        YJ();
      }
      if (!trackingMouse) {
        VL(2u);
        trackingMouse = true;
      }
    }

    /// <summary>
    /// The pressed bit is set and YJ called before base.QJ runs, so anything the base handling
    /// triggers already sees the pressed state.
    /// </summary>
    private void WmLButtonDown(ref Message m) {
      mouseState|= LG.C;
      YJ();
      base.QJ(ref m);
    }

    private void WmLButtonUp(ref Message m) {
      mouseState&= ~LG.C;
      YJ();
      base.QJ(ref m);
    }

    /// <summary>
    /// Clears hover and pressed together, and resets trackingMouse so the next WM_MOUSEMOVE calls
    /// VL(2u) again.
    /// </summary>
    private void WmMouseLeave(ref Message m) {
      base.QJ(ref m);
      mouseState = LG.A;
      trackingMouse = false;
      YJ();
    }

    public override object GJ {
      get { return skin; }
      set {
        skin = (JE) value;
        base.GJ = value;
      }
    }

    public override void FJ() {
      base.FJ();
      if (HJ) {
        ApplyFlatColors();
      }
    }

    Control R.AK {
      get { return backgroundHost; }
      set { backgroundHost = value; }
    }

    /// <summary>
    /// Skipped when KJ is true. Removing the FontChanged handler stops the RadioButton from keeping
    /// a reference to this object.
    /// </summary>
    protected override void RJ(bool disposing) {
      if (disposing && !KJ) {
        if (textFont != null) {
          textFont.Dispose();
        }
        radioButton.FontChanged-= OnFontChanged;
        skin = null;
        radioButton = null;
        backgroundHost = null;
      }
      base.RJ(disposing);
    }

    /// <summary>
    /// Picks a GL state by priority: disabled, then pressed, then hover, then normal. It adds 4
    /// when checked, e.g. hovered and checked gives GL.B + 4. The clip limits the background fill,
    /// while glyph, image and text are placed from bounds.
    /// </summary>
    private void PaintControl(QJ canvas, DJ bounds, DJ clip) {
      GL state;
      if (!radioButton.Enabled) {
        state = GL.D;
      }
      else if ((mouseState & LG.C) != 0) {
        state = GL.C;
      }
      else if ((mouseState & LG.B) != 0) {
        state = GL.B;
      }
      else {
        state = GL.A;
      }
      if (radioButton.Checked) {
        state+= 4;
      }
      TI backColor = new TI(radioButton.BackColor);
      // When TI.Y is set or the color is KnownColor.Control, ZL paints from the parent, or from
      // backgroundHost when its handle exists and CD.zb accepts it. Other known colors are looked
      // up in the skin, and any other color fills the clip as it is.
      if (backColor.Y || backColor.GB == KnownColor.Control) {
        Control parent = radioButton.Parent;
        if (backgroundHost != null && backgroundHost.IsHandleCreated && CD.zb(backgroundHost.Handle)) {
          parent = backgroundHost;
        }
        ZL(canvas, parent, bounds, clip);
      }
      else if (backColor.FB) {
        canvas.NB(clip, ((D) skin).KB(backColor.GB));
      }
      else {
        canvas.NB(clip, backColor);
      }
      if (radioButton.BackgroundImage != null) {
        AM(canvas, bounds, clip, global::A.EJ.J);
      }
      DJ content = bounds;
      Padding padding = radioButton.Padding;
      // Padding.All is -1 when the four sides differ. A positive All insets uniformly, and a
      // negative one insets each side separately, e.g. Padding(1, 2, 3, 4) takes the second
      // branch. All of 0 leaves content unchanged.
      if (padding.All != 0) {
        if (padding.All > 0) {
          content.Q(padding.All);
        }
        else {
          content.Q(padding.Left, padding.Top, padding.Right, padding.Bottom);
        }
      }
      DJ textArea = content;
      uint format = 8208;
      if (radioButton.AutoEllipsis) {
        format|= 32768;
      }
      // ShowAccelerators is consulted only when mnemonics are used and MJ is false, so its
      // first-call UI-state setup happens only then.
      if (!radioButton.UseMnemonic) {
        format|= 2048;
      }
      else if (!MJ) {
        format|= (!ShowAccelerators() ? 1048576u : 0u);
      }
      ContentAlignment checkAlign = radioButton.CheckAlign;
      ContentAlignment textAlign = radioButton.TextAlign;
      // In Normal appearance the text area makes room for the check glyph by its size plus 2. With
      // a 13-wide glyph, left alignments add 15 to IB and right alignments subtract 15 from LB.
      // TopCenter and BottomCenter shift KB or MB by the height plus 2, and MiddleCenter shifts
      // nothing.
      if (radioButton.Appearance == Appearance.Normal) {
        ContentAlignment alignment = checkAlign;
        switch (alignment) {
          case ContentAlignment.TopLeft:
          case ContentAlignment.MiddleLeft:
          case ContentAlignment.BottomLeft:
            textArea.IB = textArea.IB + (skin.QC.Width + 2);
            break;
          case ContentAlignment.TopRight:
          case ContentAlignment.MiddleRight:
          case ContentAlignment.BottomRight:
            textArea.LB = textArea.LB - (skin.QC.Width + 2);
            break;
          case ContentAlignment.TopCenter:
            textArea.KB = textArea.KB + (skin.QC.Height + 2);
            break;
          case ContentAlignment.BottomCenter:
            textArea.MB = textArea.MB - (skin.QC.Height + 2);
            break;
        }
      }
      TI foreColor = new TI(radioButton.ForeColor);
      DJ textBounds = textArea;
      if (radioButton.Appearance == Appearance.Normal) {
        // content.KB grows by 3 only for the glyph call. textArea was copied before this, so the
        // text rectangle is not affected.
        if (checkAlign == ContentAlignment.TopLeft && textAlign == ContentAlignment.TopLeft) {
          content.KB+= 3;
        }
        else if (checkAlign == ContentAlignment.TopRight && textAlign == ContentAlignment.TopRight) {
          content.KB+= 3;
        }
        skin.DD(canvas, content, checkAlign, state);
      }
      else {
        skin.WB(canvas, bounds, state);
      }
      if (radioButton.Image != null) {
        format|= skin.OC(canvas, radioButton.Image, DJ.H(textArea), radioButton.ImageAlign, radioButton.Text, textFont, textAlign, ref textBounds, radioButton.TextImageRelation, radioButton.Enabled);
      }
      else {
        format|= ND.K(textAlign);
      }
      // Where textBounds reaches or passes an edge of bounds, that edge moves 2 toward the
      // opposite side. For example, IB equal to bounds.IB becomes bounds.IB + 2.
      if (textBounds.IB <= bounds.IB) {
        textBounds.IB += 2;
      }
      if (textBounds.LB >= bounds.LB) {
        textBounds.LB-= 2;
      }
      if (textBounds.KB <= bounds.KB) {
        textBounds.KB+= 2;
      }
      if (textBounds.MB >= bounds.MB) {
        textBounds.MB-= 2;
      }
      skin.NC(canvas, radioButton.Text, textBounds, textFont, format, foreColor, state);
      // hideFocus starts false and changes only through WM_UPDATEUISTATE or ShowAccelerators.
      if (focused && !hideFocus) {
        skin.PC(canvas, radioButton.Text, textBounds, textFont, format);
      }
    }

    /// <summary>
    /// textFont stays null for Control.DefaultFont, and that null is what reaches skin.NC and
    /// skin.PC. The old wrapper is disposed before it is replaced.
    /// </summary>
    private void OnFontChanged(object sender, EventArgs e) {
      if (textFont != null) {
        textFont.Dispose();
        textFont = null;
      }
      if (radioButton.Font != Control.DefaultFont) {
        textFont = new FJ(radioButton.Font);
      }
    }

    /// <summary>
    /// On the first call only: if the system underlines access keys, both hide flags are cleared
    /// and true is returned at once. Otherwise CD.za sends WM_CHANGEUISTATE to CD.E(OJ, 2u) with
    /// J.I(1, 3), whose values match UIS_SET and UISF_HIDEFOCUS | UISF_HIDEACCEL. The answer then
    /// comes from hideAccelerators, which stays true until WM_UPDATEUISTATE clears it.
    /// </summary>
    private bool ShowAccelerators() {
      if (!uiStateInitialized) {
        if (SystemInformation.MenuAccessKeysUnderlined) {
          hideAccelerators = false;
          hideFocus = false;
          uiStateInitialized = true;
          return true;
        }
        IntPtr root = CD.E(OJ, 2u);
        uiStateInitialized = true;
        CD.za(root, WM_CHANGEUISTATE, J.I(1, 3), IntPtr.Zero);
      }
      return !hideAccelerators;
    }

    /// <summary>
    /// FlatStyle below Standard means Flat or Popup, and skin.OB must also be true.
    /// </summary>
    private bool UsesFlatStyle() {
      return skin.OB && radioButton.FlatStyle < FlatStyle.Standard;
    }

    protected override void UJ(IntPtr handle) {
      base.UJ(handle);
      if (radioButton.Font != Control.DefaultFont) {
        textFont = new FJ(radioButton.Font);
      }
      focused = radioButton.Focused;
      ApplyFlatColors();
      YJ();
    }

    protected override void VJ(IntPtr handle) {
      base.VJ(handle);
      if (textFont != null) {
        textFont.Dispose();
        textFont = null;
      }
      RestoreFlatColors();
      YJ();
    }

    /// <summary>
    /// Saves all four FlatAppearance colors, then replaces only the system ones with the skin's
    /// color for the same KnownColor, converted by V. RestoreFlatColors writes the saved values
    /// back under the same UsesFlatStyle and skin.TB test.
    /// </summary>
    private void ApplyFlatColors() {
      if (UsesFlatStyle() && skin.TB) {
        savedBorderColor = radioButton.FlatAppearance.BorderColor;
        savedCheckedBackColor = radioButton.FlatAppearance.CheckedBackColor;
        savedMouseDownBackColor = radioButton.FlatAppearance.MouseDownBackColor;
        savedMouseOverBackColor = radioButton.FlatAppearance.MouseOverBackColor;
        if (savedBorderColor.IsSystemColor) {
          radioButton.FlatAppearance.BorderColor = ((D) skin).JB(savedBorderColor.ToKnownColor()).V();
        }
        if (savedCheckedBackColor.IsSystemColor) {
          radioButton.FlatAppearance.CheckedBackColor = ((D) skin).JB(savedCheckedBackColor.ToKnownColor()).V();
        }
        if (savedMouseDownBackColor.IsSystemColor) {
          radioButton.FlatAppearance.MouseDownBackColor = ((D) skin).JB(savedMouseDownBackColor.ToKnownColor()).V();
        }
        if (savedMouseOverBackColor.IsSystemColor) {
          radioButton.FlatAppearance.MouseOverBackColor = ((D) skin).JB(savedMouseOverBackColor.ToKnownColor()).V();
        }
      }
    }

    private void RestoreFlatColors() {
      if (UsesFlatStyle() && skin.TB) {
        radioButton.FlatAppearance.BorderColor = savedBorderColor;
        radioButton.FlatAppearance.CheckedBackColor = savedCheckedBackColor;
        radioButton.FlatAppearance.MouseDownBackColor = savedMouseDownBackColor;
        radioButton.FlatAppearance.MouseOverBackColor = savedMouseOverBackColor;
      }
    }
  }
}
