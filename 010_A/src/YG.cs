/*
 * Takes one snapshot of a window's style value from J.D(handle, GWL_STYLE) and exposes its
 * disabled, visible, scroll, minimize and maximize bits as properties. Setters change only this
 * copy.
 */
using System;

namespace A {
  internal struct YG {
    private const int GWL_STYLE = -16;
    private const int WS_DISABLED = 134217728;
    private const int WS_VISIBLE = 268435456;
    private const int WS_HSCROLL = 1048576;
    private const int WS_VSCROLL = 2097152;
    private const int WS_MINIMIZE = 536870912;
    private const int WS_MAXIMIZE = 16777216;
    private int style;

    public YG(IntPtr handle) {
      style = global::A.J.D(handle, GWL_STYLE);
    }

    /// <summary>
    /// Each set bit adds a "+NAME " part, so visible plus vertical scroll gives "Style: +WS_VISIBLE
    /// +WS_VSCROLL " with a trailing space. A zero style gives just "Style: ".
    /// </summary>
    public override string ToString() {
      string text = "Style: ";
      if ((style & WS_DISABLED) != 0) {
        text+= "+WS_DISABLED ";
      }
      if ((style & WS_VISIBLE) != 0) {
        text+= "+WS_VISIBLE ";
      }
      if ((style & WS_HSCROLL) != 0) {
        text+= "+WS_HSCROLL ";
      }
      if ((style & WS_VSCROLL) != 0) {
        text+= "+WS_VSCROLL ";
      }
      if ((style & WS_MINIMIZE) != 0) {
        text+= "+WS_MINIMIZE ";
      }
      if ((style & WS_MAXIMIZE) != 0) {
        text+= "+WS_MAXIMIZE ";
      }
      return text;
    }

    public int C {
      get { return style; }
      set { style = value; }
    }

    public bool D {
      get { return style == 0; }
    }

    public bool E {
      get { return (style & WS_DISABLED) != 0; }
      set { style = value ? style | WS_DISABLED : style & ~WS_DISABLED; }
    }

    public bool F {
      get { return (style & WS_HSCROLL) != 0; }
      set { style = value ? style | WS_HSCROLL : style & ~WS_HSCROLL; }
    }

    public bool G {
      get { return (style & WS_VSCROLL) != 0; }
      set { style = value ? style | WS_VSCROLL : style & ~WS_VSCROLL; }
    }

    public bool H {
      get { return (style & (WS_VSCROLL | WS_HSCROLL)) != 0; }
    }

    public bool I {
      get { return (style & WS_MINIMIZE) != 0; }
    }

    public bool J {
      get { return (style & WS_MAXIMIZE) != 0; }
    }

    public bool K {
      get { return (style & WS_VISIBLE) != 0; }
      set { style = value ? style | WS_VISIBLE : style & ~WS_VISIBLE; }
    }

    /// <summary>
    /// True only when neither WS_MINIMIZE nor WS_MAXIMIZE is set, so a style of 0 gives true.
    /// </summary>
    public bool L {
      get { return (style & (WS_MINIMIZE | WS_MAXIMIZE)) == 0; }
    }

    /// <summary>
    /// The default value with style 0, so D is true for it and L is true as well.
    /// </summary>
    public static YG M {
      get { return empty; }
    }
    private static YG empty = new YG();
  }
}
