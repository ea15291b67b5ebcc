/*
 * Draws a custom window frame for one WinForms Form in place of the default one: caption, borders,
 * caption buttons, menu bar and owner-drawn top-level menu items, plus window regions and
 * color-key transparency. QJ receives each window message, forwards most of them to the overlay,
 * and routes them to an On… handler by number. Private messages in the 0x3900 range, which the
 * class posts to its own window, defer caption and frame repaints. UJ attaches: it reads the
 * form's state, computes frameMargins, grows the form by those margins and builds the region. VJ
 * reverses this. Handlers share state through the flags bit set and the cached metrics.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;
using TelsaNex.Drawing;

namespace A
{
    /// <summary>
    /// Each instance serves the one Form passed to its constructor and subscribes to that form's
    /// FormClosed and MdiChildActivate events, which RJ unsubscribes again. Per-window state is
    /// kept in the fields below, and the boolean state is packed into flags using the Flag
    /// constants.
    /// </summary>
    internal sealed class TH : NB,
	    SH,
	    S
    {
	    /// <summary>
	    /// Each constant is its own power of two, so several can be combined into one mask. For
	    /// example, the constructor starts flags at FlagButtonsEnabled | FlagHideFocus |
	    /// FlagHideAccelerators = 0x200 | 0x8 | 0x4 = 0x20C.
	    /// </summary>
	    private const int FlagNone = 0x00000000;
	    private const int FlagUiStateQueried = 0x00000001;
	    private const int FlagMdiChild = 0x00000002;
	    private const int FlagHideAccelerators = 0x00000004;
	    private const int FlagHideFocus = 0x00000008;
	    private const int FlagCaptionDirty = 0x00000010;
	    private const int FlagRegionUpdate = 0x00000020;
	    private const int FlagShown = 0x00000040;
	    private const int FlagMdiChildShown = 0x00000080;
	    private const int FlagClosing = 0x00000100;
	    private const int FlagButtonsEnabled = 0x00000200;
	    private const int FlagReserved = 0x00000400;
	    private const int FlagDetached = 0x00000800;
	    private const int FlagHasMenu = 0x00001000;
	    private const int FlagInMenuLoop = 0x00002000;
	    private const int FlagMouseMenu = 0x00004000;
	    private const int FlagUpdatingMenu = 0x00008000;
	    private const int FlagFrameOnly = 0x00010000;
	    private const int FlagStateChanged = 0x00020000;
	    private const int FlagMdiButtonHot = 0x00040000;
	    private const int FlagBorderChanging = 0x00080000;
	    private const int FlagSuppressStyle = 0x00100000;
	    private const int FlagAttaching = 0x00200000;
	    private const int FlagCreated = 0x00400000;
	    private const int FlagStyleChanged = 0x00800000;
	    private const int FlagNoClose = 0x01000000;
	    private const int FlagReserved2 = 0x02000000;
	    private const int FlagGlass = 0x04000000;

	    /// <summary>
	    /// The form being framed. It is set once in the constructor and nulled in RJ, so any code
	    /// that runs after disposal sees null here.
	    /// </summary>
	    private Form hostForm;
	    private MdiClient mdiClient;
	    private ZI overlay;
	    private WE renderer;
	    /// <summary>
	    /// Created lazily by HookMenuItems and keyed by the menu object itself. UnhookMenuItems
	    /// removes single entries, and UnhookAllMenus clears the table and sets it to null again,
	    /// so callers test it for null first.
	    /// </summary>
	    private Hashtable hookedMenus;
	    private MainMenu currentMenu;
	    private PI metrics;
	    private FK hotButton;
	    private WK activeState;
	    private FormBorderStyle borderStyle;
	    /// <summary>
	    /// Three rectangles filled in OnEnterMenuLoop. OnEnterIdle hit-tests the cursor against
	    /// them and PaintMdiButtons repaints them. The array stays null until a menu loop starts
	    /// while metrics.SF is set.
	    /// </summary>
	    private DJ[] mdiButtonBounds;
	    private LN smallIcon;
	    private Size restoreSize;
	    private Margins frameMargins;
	    /// <summary>
	    /// Region handle owned by this class. Every path that installs a new region first frees the
	    /// old one through CD.V, and RJ frees it on disposal.
	    /// </summary>
	    private IntPtr windowRegion;
	    /// <summary>
	    /// Scratch region created empty in the constructor. OnNcPaint and MenuItem_DrawItem reuse
	    /// it as a clip, so both overwrite its contents before they use it.
	    /// </summary>
	    private IntPtr clipRegion;
	    private Color originalBackColor;
	    /// <summary>
	    /// Set by GetMenuOrigin. Its O component is subtracted from menu item Y positions, and
	    /// metrics.CF.JB is added, to map item bounds onto the menu bar area of the drawing canvas.
	    /// </summary>
	    private EJ menuOrigin;
	    private ZG flags;
	    /// <summary>
	    /// Starts at MI.U(15) - 1 in UJ and is replaced by the measured menu bar height when
	    /// UpdateMenuBarHeight succeeds. OnMinimized treats any value above the default as a reason
	    /// to restore the client size.
	    /// </summary>
	    private int menuBarHeight;
	    /// <summary>
	    /// UJ sets 0 for a normal window, 1 for a minimized one and 2 for a maximized one. OnSize
	    /// later takes the value from the message's WParam. Sizing hit tests, cursors and caption
	    /// painting all skip the maximized case 2.
	    /// </summary>
	    private int sizeState;
	    private int previousSizeState;
	    /// <summary>
	    /// Holds the system command from WParam with its low four bits cleared by the 0xFFF0 mask.
	    /// </summary>
	    private int lastSysCommand;
	    private int monitorCount;
	    private bool compositionEnabled;
	    private string caption;
	    private XG frameStyle;
	    private YG frameState;
	    /// <summary>
	    /// Both delegates are created once in the constructor and reused by every hook and unhook,
	    /// so the -= and += calls in HookMenuItems and UnhookMenuItems always refer to the same
	    /// handler pair.
	    /// </summary>
	    private DrawItemEventHandler drawItemHandler;
	    private MeasureItemEventHandler measureItemHandler;

        /// <summary>
        /// Delegates to the main constructor with XG.QB as the starting frame style.
        /// </summary>
        public TH(Form form) : this(form, XG.QB) { }

	    /// <summary>
	    /// The order matters. originalBackColor is captured before any skin color is applied, so
	    /// RestoreBackColor can write back the form's own value. metrics is the PI passed to the
	    /// base constructor, read back through TO.
	    /// </summary>
	    public TH(Form form, XG style) : base(form, new PI()) {
		    hostForm = form;
		    originalBackColor = hostForm.BackColor;
		    frameMargins = new Margins(0);
		    metrics = (PI)TO;
		    activeState = global::A.WK.A;
		    hotButton = FK.A;
		    
		    // Empty region handle reused as a clip by the painting code. RJ frees it.
		    clipRegion = CD.L(0, 0, 0, 0);
		    overlay = new ZI(this);
		    
		    frameStyle = style;
		    monitorCount = SystemInformation.MonitorCount;
		    compositionEnabled = VH.Y;
		    drawItemHandler = new DrawItemEventHandler(MenuItem_DrawItem);
		    measureItemHandler = new MeasureItemEventHandler(MenuItem_MeasureItem);
		    // Caption buttons start enabled, and accelerators and focus cues start hidden, until
		    // OnUpdateUiState reports otherwise.
		    flags = new ZG(FlagButtonsEnabled | FlagHideFocus | FlagHideAccelerators);
		    if (hostForm.IsMdiChild) {
		        flags[FlagMdiChild] = true;
		    }
		    // These two subscriptions are paired with the removals in RJ. A second instance on the
		    // same form would add its own handlers alongside these.
		    hostForm.FormClosed += new FormClosedEventHandler(Form_FormClosed);
            hostForm.MdiChildActivate += new EventHandler(Form_MdiChildActivate);
	    }

	    /// <summary>
	    /// Runs only when HJ is true. It re-applies layout, which recomputes margins, resizes the
	    /// form and rebuilds the region, and then re-applies the skin back color.
	    /// </summary>
	    public override void FJ() {
		    if (HJ) {
			    ApplyLayout();
			    ApplySkinBackColor();
		    }
	    }

	    /// <summary>
	    /// The setter keeps a typed copy in renderer before forwarding to the base. A value that is
	    /// not a WE throws InvalidCastException; a null value is stored as null.
	    /// </summary>
	    public override object GJ {
		    get {
			    return (renderer);
		    }
		    set {
			    renderer = (WE)value;
			    base.GJ = value;
		    }
	    }

	    public override bool JJ {
		    get {
			    return (true);
		    }
	    }

	    public ZI KL {
		    get {
			    return (overlay);
		    }
	    }

	    /// <summary>
	    /// Explicit interface members: S.BK applies the skin back color and S.CK restores the
	    /// form's original one.
	    /// </summary>
	    void S.BK() { 
            ApplySkinBackColor(); 
        }

	    void S.CK() { 
            RestoreBackColor(); 
        }

	    /// <summary>
	    /// Message dispatch. When MJ is set, the listed cursor, position, non-client mouse and
	    /// mouse messages go straight to PL and skip the overlay and every handler. For example,
	    /// 0x0020 then never reaches OnSetCursor, although it does when MJ is clear.
	    /// </summary>
	    protected override void QJ(ref Message m) {
		    if (MJ) {
			    switch(m.Msg) {
			    case 0x000A:
			    case 0x0020:
			    case 0x0046:
			    case 0x00A0:
			    case 0x00A1:
			    case 0x00A2:
			    case 0x00A3:
			    case 0x00A4:
			    case 0x00A5:
			    case 0x0200:
			    case 0x0201:
			    case 0x0202:
			    case 0x02A2:
				    PL(ref m);
				    return;
			    }
		    }
		    // Message 0x0018 is handled before the overlay forward below, because OnShowWindow
		    // forwards it to the overlay itself, and only when KJ is false.
		    if (m.Msg == 0x0018) {
			    OnShowWindow(ref m);
			    return;
		    }
		    // The overlay sees every other message before the handlers run. Its call does not stop
		    // the handlers from running afterwards.
		    if (overlay != null) {
			    overlay.MU(ref m);
		    }
		    // Message numbers below 0x0400 are dispatched by this switch. Anything without a case
		    // goes to base.QJ, and the method returns without reaching the private-message switch.
		    if (m.Msg < 0x0400) {
			    switch(m.Msg) {
			    case 0x0001:
				    OnCreate(ref m);
				    break;
			    case 0x0005:
				    OnSize(ref m);
				    break;
			    case 0x000C:
				    OnSetText(ref m);
				    break;
			    case 0x0010:
				    OnClose(ref m);
				    break;
			    case 0x0014:
				    OnEraseBackground(ref m);
				    break;
			    case 0x001A:
				    OnSettingChange(ref m);
				    break;
			    case 0x001C:
				    OnActivateApp(ref m);
				    break;
			    case 0x0020:
				    OnSetCursor(ref m);
				    break;
			    case 0x0024:
				    OnGetMinMaxInfo(ref m);
				    break;
			    case 0x0046:
				    OnWindowPosChanging(ref m);
				    break;
			    case 0x0047:
				    OnWindowPosChanged(ref m);
				    break;
			    case 0x007D:
				    OnStyleChanged(ref m);
				    break;
			    case 0x0080:
				    OnSetIcon(ref m);
				    break;
			    case 0x0083:
				    OnNcCalcSize(ref m);
				    break;
			    case 0x0085:
				    OnNcPaint(ref m);
				    break;
			    case 0x0086:
				    OnNcActivate(ref m);
				    break;
			    case 0x0088:
				    OnSyncPaint(ref m);
				    break;
			    case 0x00A1:
				    OnNcLeftButtonDown(ref m);
				    break;
			    case 0x00A3:
				    OnNcLeftButtonDoubleClick(ref m);
				    break;
			    case 0x00AE:
				    OnNcUahDrawCaption(ref m);
				    break;
			    case 0x00AF:
				    OnNcUahDrawFrame(ref m);
				    break;
			    case 0x0112:
				    OnSysCommand(ref m);
				    break;
			    case 0x0117:
				    OnInitMenuPopup(ref m);
				    break;
			    case 0x0121:
				    OnEnterIdle(ref m);
				    break;
			    case 0x0128:
				    OnUpdateUiState(ref m);
				    break;
			    case 0x0211:
				    OnEnterMenuLoop(ref m);
				    break;
			    case 0x0212:
				    OnExitMenuLoop(ref m);
				    break;
			    case 0x0318:
				    OnPrintClient(ref m);
				    break;
			    case 0x031E:
				    OnCompositionChanged(ref m);
				    break;
			    default:
				    base.QJ(ref m);
				    break;
			    }
			    return;
		    }
		    // Private messages. This class itself posts 0x3902 (OnShowWindow,
		    // Form_MdiChildActivate, DefWndProcAndRefresh), 0x3903 (RequestCaptionRedraw,
		    // RequestFrameRestore), 0x390B (OnMinimized), 0x390D (AttachFull) and 0x3918
		    // (OnSetText, sent to the MDI parent).
		    switch(m.Msg) {
		    case 0x3900:
			    OnPaintRequest(ref m);
			    break;
		    case 0x3902:
			    OnRefreshFrame(ref m);
			    break;
		    case 0x3903:
			    OnRedrawCaptionState(ref m);
			    break;
		    case 0x390B:
			    OnRestoreClientSize(ref m);
			    break;
		    case 0x390D:
			    OnUpdateRegionRequest(ref m);
			    break;
		    case 0x3910:
			    OnMenuChanged(ref m);
			    break;
		    case 0x3912:
			    OnSetBorderStyle(ref m);
			    break;
		    case 0x3917:
			    OnQueryActiveState(ref m);
			    break;
		    case 0x3918:
			    OnRedrawCaption(ref m);
			    break;
		    default:
			    base.QJ(ref m);
			    break;
		    }
	    }

	    /// <summary>
	    /// Paints the skinned background into the DC passed in WParam only when renderer.RB and DM
	    /// both hold and a DC is present, returning 0 without base processing. In every other case
	    /// the default handling runs, which is also where IP ends up when it sends 0x318 while
	    /// unskinned.
	    /// </summary>
	    private void OnPrintClient(ref Message m) {
		    if (renderer.RB && DM && m.WParam != IntPtr.Zero) {
                PaintBackground(m.WParam);
			    m.Result = IntPtr.Zero;
			    return;
		    }
		    base.QJ(ref m);
	    }

	    /// <summary>
	    /// Renders into an off-screen canvas the size of the bounds returned by J.Y(OJ), then
	    /// copies the result to hdc through canvas.XB, so the target DC receives one finished
	    /// image.
	    /// </summary>
	    private void PaintBackground(IntPtr hdc) {
		    DJ bounds = global::A.J.Y(OJ);
		    QJ canvas = renderer.IB(bounds.SB);
		    PaintFormBackground(canvas, bounds, bounds);
		    canvas.XB(hdc, bounds);
	    }
        	    
	    /// <summary>
	    /// Only the DC's clip box is redrawn. The clip box is read with CD.D and converted to a DJ,
	    /// and the painting is restricted to it through canvas.BB before GN fills it.
	    /// </summary>
	    private void OnEraseBackground(ref Message m) {
		    if (renderer.RB && DM && m.WParam != IntPtr.Zero) {
			    IntPtr hdc = m.WParam;
                CD.WB clipBox;
                CD.D(hdc, out clipBox);
                
                // When clip.J is false, nothing is painted, but the result is still set to 1, so
                // the default erase is skipped in that case as well.
                DJ clip = global::A.J.M(clipBox);
			    if (clip.J) {
			    	DJ bounds = global::A.J.Y(m.HWnd);
				    QJ canvas = renderer.IB(bounds.SB);
				    canvas.BB(clip);
				    GN(canvas, bounds, clip);
				    canvas.XB(hdc, clip);
			    }
			    // A nonzero result reports the background as erased, so the default erase does not
			    // paint over the skinned fill.
			    m.Result = new IntPtr(1);
			    return;
		    }
		    base.QJ(ref m);
	    }

	    /// <summary>
	    /// After PL runs, each child control is asked to update, so children redraw right after the
	    /// synchronous paint.
	    /// </summary>
	    private void OnSyncPaint(ref Message m) {
		    PL(ref m);
		    UpdateChildControls();
	    }

	    /// <summary>
	    /// Reads the new composition state into compositionEnabled, then re-applies the DWM
	    /// attributes. If glass was on and CanUseGlass now fails, transparency is removed before
	    /// the region is rebuilt. If glass is now possible, UpdateRegion sets FlagGlass itself.
	    /// </summary>
	    private void OnCompositionChanged(ref Message m) {
		    base.QJ(ref m);
			CD.A(out compositionEnabled);
		    SetDwmAttributes(false);
		    // UpdateRegion is given metrics.GD in both branches, so the region is rebuilt at the
		    // current frame size whichever way composition changed.
		    if (flags[FlagGlass] && !CanUseGlass()) {
			    SetGlassTransparency(false);
			    UpdateRegion(metrics.GD);
		    }
		    else if (!flags[FlagGlass] && CanUseGlass()) {
			    UpdateRegion(metrics.GD);
		    }
		    PL(ref m);
	    }

	    /// <summary>
	    /// Child controls are updated only when WParam is nonzero. A zero WParam gets only the PL
	    /// call.
	    /// </summary>
	    private void OnActivateApp(ref Message m) {
		    PL(ref m);
		    if (m.WParam != IntPtr.Zero) {
			    UpdateChildControls();
		    }
	    }

	    /// <summary>
	    /// Paints the non-client area. The window bounds come from J.V and a canvas of that size is
	    /// drawn. Only the four frame strips are copied to the window DC, so the client area is
	    /// never drawn over here. The DC is released and the result set to 0 on both paths.
	    /// </summary>
	    private void OnNcPaint(ref Message m) {
		    IntPtr hdc = CD.A(m.HWnd, IntPtr.Zero, 19u);
		    DJ bounds = global::A.J.V(m.HWnd);
		    QJ canvas = renderer.IB(bounds.SB);

		    // Under glass the whole canvas is first filled through canvas.NB with renderer.YD,
		    // using metrics.ID as the margins.
		    if (flags[FlagGlass]) {
			    canvas.NB(new DJ(bounds.SB), metrics.ID, renderer.YD);
		    }
		    // A WParam of 1 and a region update in progress (FlagRegionUpdate, set by
		    // UpdateRegion) both force a full frame paint. Any other WParam is treated as an
		    // update region that limits the paint.
		    if (global::A.J.p(m.WParam) == 1 || flags[FlagRegionUpdate]) {
			    bounds.U(-bounds.HB, -bounds.JB);
			    SK(canvas, bounds, IntPtr.Zero);
                Margins margins = metrics.ID;
			    canvas.XB(hdc, new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB + margins.Top));
			    canvas.XB(hdc, new DJ(bounds.IB, bounds.KB + margins.Top, bounds.IB + margins.Left, bounds.MB - margins.Bottom));
			    canvas.XB(hdc, new DJ(bounds.LB - margins.Right, bounds.KB + margins.Top, bounds.LB, bounds.MB - margins.Bottom));
			    canvas.XB(hdc, new DJ(bounds.IB, bounds.MB - margins.Bottom, bounds.LB, bounds.MB));
		    }
		    else {
			    // clipRegion is rebuilt from the update region in WParam and moved by the negated
			    // window position, then selected as the DC clip. The client rectangle metrics.LD
			    // is excluded from it, and so is the menu bar metrics.CF while a menu loop runs.
			    CD.K(clipRegion, m.WParam, IntPtr.Zero, 5);
			    CD.K(clipRegion, -bounds.HB, -bounds.JB);
			    CD.zi(hdc, clipRegion);
			    // Excluding metrics.LD keeps the client area out of reach. Excluding metrics.CF
			    // during a menu loop leaves the menu bar to the item drawing done elsewhere.
			    CD.J(hdc, metrics.LD.IB, metrics.LD.KB, metrics.LD.LB, metrics.LD.MB);
			    if (flags[FlagInMenuLoop]) {
				    CD.J(hdc, metrics.CF.IB, metrics.CF.KB, metrics.CF.LB, metrics.CF.MB);
			    }
			    canvas.BB(clipRegion);
			    bounds.U(-bounds.HB, -bounds.JB);
			    SK(canvas, bounds, IntPtr.Zero);
			    Margins margins = metrics.ID;
			    canvas.XB(hdc, new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB + margins.Top));
			    canvas.XB(hdc, new DJ(bounds.IB, bounds.KB + margins.Top, bounds.IB + margins.Left, bounds.MB - margins.Bottom));
			    canvas.XB(hdc, new DJ(bounds.LB - margins.Right, bounds.KB + margins.Top, bounds.LB, bounds.MB - margins.Bottom));
			    canvas.XB(hdc, new DJ(bounds.IB, bounds.MB - margins.Bottom, bounds.LB, bounds.MB));
			    // The clip is removed from the DC before it is released, so later users of the
			    // same DC are not limited by clipRegion.
			    CD.zi(hdc, IntPtr.Zero);
		    }
		    CD.F(m.HWnd, hdc);
		    m.Result = IntPtr.Zero;
	    }

	    /// <summary>
	    /// When FlagSuppressStyle is set, a nested call made from inside DefWndProcWithoutCaption
	    /// or SetGlassTransparency is passed straight to PL, so the stripped style bits are not
	    /// acted on again.
	    /// </summary>
	    private void OnNcCalcSize(ref Message m) {
            // This check must stay first, ahead of RefreshState and the structure read, so the
            // nested call does none of that work.
            if (flags[FlagSuppressStyle]) {
                PL(ref m);
                return;
            }
            CD.EC parameters = (CD.EC)Marshal.PtrToStructure(m.LParam, typeof(CD.EC));
		    if (!flags[FlagAttaching]) {
			    RefreshState();
		    }
		    // With a nonzero WParam, the first rectangle is replaced. Default processing runs
		    // first, then a size-only copy of the window rectangle goes to TK to get the client
		    // rectangle. That client rectangle is moved back by the window's HB and JB and written
		    // into the structure.
		    if (global::A.J.p(m.WParam) != 0) {
			    DefWndProcWithoutCaption(ref m);
			    DJ window = global::A.J.M(parameters.A);
			    DJ size = new DJ(window.TB, window.UB);
			    DJ client = size;
			    TK(size, ref client);
			    client.U(window.HB, window.JB);
			    parameters.A = global::A.J.N(client);
			    Marshal.StructureToPtr(parameters, m.LParam, false);
			    // The handler returns 1792 as the result instead of the default one, and returns
			    // without calling PL a second time.
			    m.Result = new IntPtr(1792);
			    return;
		    }
		    PL(ref m);
	    }

	    /// <summary>
	    /// Runs default processing for the size calculation with the window style bits 0x00400000 |
	    /// 0x00800000 masked out of the value read by J.D at index -16, then writes the original
	    /// value back. Forms with VH.X, a menu or MDI-child status take the plain PL path instead.
	    /// </summary>
	    private void DefWndProcWithoutCaption(ref Message m) {
		    if (VH.X || flags[FlagHasMenu | FlagMdiChild]) {
			    PL(ref m);
			    return;
		    }
		    // The flag is raised before the style is changed and lowered after it is restored, so
		    // OnStyleChanged keeps the current frameStyle and a nested OnNcCalcSize passes
		    // through. When frameStyle.H is false or the form is an MDI container, this branch
		    // does not run and PL is not called.
		    if (frameStyle.H && !hostForm.IsMdiContainer) {
			    flags[FlagSuppressStyle] = true;
			    int style = global::A.J.D(m.HWnd, -16);
			    global::A.J.G(m.HWnd, -16, style & ~(0x00400000 | 0x00800000));
			    PL(ref m);
			    global::A.J.G(m.HWnd, -16, style);
			    flags[FlagSuppressStyle] = false;
		    }
	    }

	    /// <summary>
	    /// Tracks activation. An active WParam sets activeState to WK.A, anything else sets WK.B
	    /// and marks the caption dirty, which lets OnSetCursor request a repaint later. The
	    /// painting step that follows differs with MJ.
	    /// </summary>
	    private void OnNcActivate(ref Message m) {
		    // LParam is replaced with -1 before PL runs.
		    m.LParam = new IntPtr(-1);
		    PL(ref m);
		    bool active = global::A.J.p(m.WParam) != 0;
		    if (active) {
			    activeState = global::A.WK.A;
		    }
		    else {
			    activeState = global::A.WK.B;
			    // The dirty mark is cleared by the next OnSetCursor whose hit test is not 1, or by
			    // OnNcLeftButtonDown, and either path can repaint the caption.
			    flags[FlagCaptionDirty] = true;
		    }
		    if (MJ) {
			    if (frameStyle.PB) {
				    PaintFrame(global::A.DJ.K);
			    }
		    }
		    else if (frameStyle.PB) {
			    TL();
			    if (!VH.X) {
				    RequestCaptionRedraw(false);
			    }
			    if (active) {
				    UpdateChildControls();
			    }
		    }
	    }

	    /// <summary>
	    /// Hit test 2 gets PL first. When VH.X is false and frameStyle.H holds, the pressed look is
	    /// drawn next: a hot caption button is repainted in state ZK.C, and otherwise a caption
	    /// repaint is queued.
	    /// </summary>
	    private void OnNcLeftButtonDown(ref Message m) {
		    int hitTest = global::A.J.p(m.WParam);
		    if (hitTest == 2) {
			    PL(ref m);
		    }
		    if (!VH.X && frameStyle.H) {
			    if (hotButton != FK.A) {
				    PaintCaptionButton(hotButton, global::A.ZK.C);
			    }
			    else {
				    RequestCaptionRedraw(true);
			    }
			    flags[FlagCaptionDirty] = false;
		    }

		    // A maximized window (sizeState 2) skips these system commands and falls through to
		    // base.QJ. For example, a press on hit test 2 then runs through both PL and base.QJ.
		    if (sizeState != 2) {
			    if (hitTest == 2) {
				    CD.B(OJ, 0x112u, 0xF012, m.LParam);
				    return;
			    }
			    if (hitTest >= 10 && hitTest <= 18) {
				    // Hit tests 10 to 18 become system commands 0xF000 + hitTest - 9, so 10 gives
				    // 0xF001 and 18 gives 0xF009. Message 0x112 is routed by QJ to OnSysCommand.
				    CD.B(OJ, 0x112u, hitTest - 10 + 1 + 0xF000, m.LParam);
				    return;
			    }
		    }
		    base.QJ(ref m);
	    }

	    /// <summary>
	    /// Only hit test 2 gets default double-click handling. Every other double-click in the
	    /// non-client area is swallowed with a result of 0.
	    /// </summary>
	    private void OnNcLeftButtonDoubleClick(ref Message m) {
		    int hitTest = global::A.J.p(m.WParam);
            if (hitTest == 2)  {
                PL(ref m);
                return;
            }
            m.Result = IntPtr.Zero;
	    }

	    /// <summary>
	    /// After base processing, frameStyle is rebuilt from the live window and frameMargins from
	    /// it, unless FlagSuppressStyle shows that the style change came from this class. A caption
	    /// repaint is queued only outside attachment and only when VH.X is false.
	    /// </summary>
	    private void OnStyleChanged(ref Message m) {
		    base.QJ(ref m);
		    if (!flags[FlagSuppressStyle]) {
			    frameStyle = new XG(OJ);
			    frameMargins = GetFrameMargins(frameStyle, true);
			    flags[FlagStyleChanged] = true;
			    if (!VH.X && !flags[FlagAttaching]) {
				    if (frameStyle.H) {
					    RequestCaptionRedraw(true);
				    }
			    }
		    }
	    }

	    /// <summary>
	    /// Answered with 0 and no default processing, as is the frame message in the next handler.
	    /// </summary>
	    private void OnNcUahDrawCaption(ref Message m) {
		    m.Result = IntPtr.Zero;
	    }

	    private void OnNcUahDrawFrame(ref Message m) {
		    m.Result = IntPtr.Zero;
	    }

	    private void OnWindowPosChanging(ref Message m) {
            if (flags[FlagMdiChild]) {
                CD.CC position = (CD.CC)Marshal.PtrToStructure(m.LParam, typeof(CD.CC));
                if (position.fe < 0 && position.fd < 0 && CD.J(m.HWnd)) {
                    DJ bounds = GetMdiMaximizedBounds();
                    if (!bounds.I) {
                        position.fd = bounds.IB;
                        position.fe = bounds.KB;
                        position.C = bounds.TB;
                        position.D = bounds.UB;
                        Marshal.StructureToPtr(position, m.LParam, false);
                    }
                }
            }
            PL(ref m);
	    }

	    /// <summary>
	    /// Works like OnWindowPosChanging but moves the window by frameMargins. Example: fd -4, fe
	    /// -30, C 800, D 600 with margins Left 4, Top 30, Right 4, Bottom 4 gives fd -4, fe -30, C
	    /// 800 - 8 + 8 = 800 and D 600 - 30 - 4 + 34 = 600.
	    /// </summary>
	    private void AdjustMdiChildPosition(ref Message m) {
		    if (flags[FlagMdiChild]) {
			    CD.CC position = (CD.CC)Marshal.PtrToStructure(m.LParam, typeof(CD.CC));
			    if (position.fe < 0 && position.fd < 0 && CD.J(m.HWnd)) {
				    int top = -position.fe;
				    int left = -position.fd;
				    position.fd = -frameMargins.Left;
				    position.fe = -frameMargins.Top;
				    // C loses twice the left offset and gains the left and right margins; D loses
				    // the top and left offsets and gains the top and bottom margins.
				    position.C = position.C - 2 * left + frameMargins.Left + frameMargins.Right;
				    position.D = position.D - top - left + frameMargins.Top + frameMargins.Bottom;
				    Marshal.StructureToPtr(position, m.LParam, false);
			    }
		    }
		    PL(ref m);
	    }

	    /// <summary>
	    /// FlagFrameOnly and FlagStateChanged are cleared on every call, so they describe only the
	    /// position change currently being handled.
	    /// </summary>
	    private void OnWindowPosChanged(ref Message m) {
		    CD.CC position = (CD.CC)Marshal.PtrToStructure(m.LParam, typeof(CD.CC));
		    flags[FlagFrameOnly] = false;
		    flags[FlagStateChanged] = false;
		    
            if (MJ) {
                if (position.ff == 0x1837u) {
                    SL();
                    m.Result = IntPtr.Zero;
                }
                else PL(ref m);
                return;
            }
            
		    // When MJ is clear, an ff value of exactly 0x1803 marks a frame-only change, which
		    // queues a caption repaint after PL unless VH.X is set.
		    if (position.ff == 0x1803u) {
			    flags[FlagFrameOnly] = true;
		    }
		    PL(ref m);

		    // The 0x8000 bit in ff sets FlagStateChanged and runs OnMinimized, which may restore
		    // the client size saved by OnSysCommand.
		    if ((position.ff & 0x8000u) != 0) {
			    flags[FlagStateChanged] = true;
			    OnMinimized(position.ff);
		    }
		    if (flags[FlagFrameOnly] && !VH.X) {
			    RequestCaptionRedraw(true);
		    }
	    }

	    /// <summary>
	    /// Keeps the previous size state, then reads the new one from WParam. Outside attachment
	    /// the region is rebuilt from the window bounds for states 0 and 2, and for state 1 only
	    /// when frameStyle.I holds. Any other WParam value leaves the region alone.
	    /// </summary>
	    private void OnSize(ref Message m) {
		    previousSizeState = sizeState;
		    sizeState = global::A.J.p(m.WParam);
		    if (!flags[FlagAttaching]) {
			    switch (sizeState) {
			    case 0:
			    case 2:
				    UpdateRegion(global::A.J.W(m.HWnd));
				    break;
			    case 1:
				    if (frameStyle.I) {
					    UpdateRegion(global::A.J.W(m.HWnd));
				    }
				    break;
			    }
		    }
		    base.QJ(ref m);
	    }

	    /// <summary>
	    /// Only action 1 can set the hide values to true: bit 2 hides accelerators and bit 1 hides
	    /// focus. Any other action leaves both false. The frame is repainted only when either value
	    /// differs from the stored flag. Example: from the constructor's state, action 2 with state
	    /// 3 clears both flags and repaints.
	    /// </summary>
	    private void OnUpdateUiState(ref Message m) {
		    base.QJ(ref m);
		    int action = global::A.J.K(m.WParam);
		    int state = global::A.J.L(m.WParam);
		    bool hideAccelerators = false;
		    bool hideFocus = false;
		    if (action == 1) {
			    if ((state & 0x2) != 0) {
				    hideAccelerators = true;
			    }
			    if ((state & 0x1) != 0) {
				    hideFocus = true;
			    }

		    }
		    else if (action == 2) {
			    if ((state & 0x2) != 0) {
				    hideAccelerators = false;
			    }
			    if ((state & 0x1) != 0) {
				    hideFocus = false;
			    }
		    }
		    // Both flags are stored on either path. The only difference is the full-frame repaint
		    // through PaintFrame(DJ.K) when a value changed.
		    if (hideAccelerators != flags[FlagHideAccelerators] || hideFocus != flags[FlagHideFocus]) {
			    flags[FlagHideAccelerators] = hideAccelerators;
			    flags[FlagHideFocus] = hideFocus;
			    PaintFrame(global::A.DJ.K);
			    return;
		    }
		    flags[FlagHideAccelerators] = hideAccelerators;
		    flags[FlagHideFocus] = hideFocus;
	    }

	    /// <summary>
	    /// Runs only for a zero WParam. It marks the loop, resets PH.QQ, recomputes menuOrigin,
	    /// repaints the menu bar and queues a caption repaint before PL runs.
	    /// </summary>
	    private void OnEnterMenuLoop(ref Message m) {
		    if (m.WParam == IntPtr.Zero) {
			    flags[FlagInMenuLoop] = true;
			    PH.QQ = 0;
			    menuOrigin = GetMenuOrigin();
			    if (metrics.RF || metrics.SF) {
				    PaintMenuBar();
			    }
			    RequestCaptionRedraw(true);
			    if (metrics.SF) {
				    MainMenu menu = GetMainMenu();
				    if (menu != null) {
					    // The three MDI button rectangles sit at positions Count+1 to Count+3 of
					    // the menu, just after the menu's own items, which VS addresses at i+1 in
					    // this mode. With 5 items, they are positions 6, 7 and 8.
					    if (mdiButtonBounds == null) {
						    mdiButtonBounds = new DJ[3];
					    }
					    mdiButtonBounds[0] = GetMenuItemBounds(menu.Handle, (menu.MenuItems.Count + 1), global::A.DJ.K);
					    mdiButtonBounds[1] = GetMenuItemBounds(menu.Handle, (menu.MenuItems.Count + 2), global::A.DJ.K);
					    mdiButtonBounds[2] = GetMenuItemBounds(menu.Handle, (menu.MenuItems.Count + 3), global::A.DJ.K);
				    }
			    }
			    PL(ref m);
			    return;
		    }
		    PL(ref m);
	    }

	    private void OnExitMenuLoop(ref Message m) {
		    PH.PQ = global::A.EJ.J;
		    if (flags[FlagInMenuLoop]) {
			    flags[FlagInMenuLoop] = false;
			    PH.QQ = 0;
			    if (metrics.RF || metrics.SF) {
				    PaintMenuBar();
			    }
		    }
		    PL(ref m);
	    }

	    /// <summary>
	    /// PH.PQ is reset on every popup. For a top-level popup (L of LParam is 0) opened while
	    /// PH.QQ is 0, it is set below the item at index K(LParam). Example: item JB 30,
	    /// menuOrigin.O 30, CF.JB 31 and item UB 19 give y 50, or 48 when VH.T and VH.X both hold.
	    /// </summary>
	    private void OnInitMenuPopup(ref Message m) {
		    PH.PQ = global::A.EJ.J;
		    if (global::A.J.L(m.LParam) == 0 && PH.QQ == 0) {
			    MainMenu menu = GetMainMenu();
			    if (menu != null) {
				    int index = global::A.J.K(m.LParam);
				    if (index >= 0) {
					    DJ itemBounds = GetMenuItemBounds(menu.Handle, index, global::A.DJ.K);
					    if (VH.T && VH.X) {
						    PH.PQ = new EJ(0, itemBounds.JB - menuOrigin.O + metrics.CF.JB + itemBounds.UB - 2);
					    }
					    else {
						    PH.PQ = new EJ(0, itemBounds.JB - menuOrigin.O + metrics.CF.JB + itemBounds.UB);
					    }
				    }
			    }
		    }
		    // FlagUpdatingMenu is held around PL, so an OnMenuChanged that arrives during popup
		    // setup does not re-hook the menu.
		    flags[FlagUpdatingMenu] = true;
		    PL(ref m);
		    flags[FlagUpdatingMenu] = false;
	    }

	    /// <summary>
	    /// Runs after PL, and only when WParam is 2 and either a menu loop is active or metrics.SF
	    /// holds. The screen cursor position is tested against the cached MDI button rectangles.
	    /// Entering one sets FlagMdiButtonHot and repaints; leaving all three clears the flag and
	    /// repaints once.
	    /// </summary>
	    private void OnEnterIdle(ref Message m) {
		    PL(ref m);
		    if (global::A.J.p(m.WParam) == 2) {
			    if (flags[FlagInMenuLoop] || metrics.SF) {
				    CD.XB cursor;
				    CD.A(out cursor);
				    EJ point = new EJ(cursor.A, cursor.B);
				    if (mdiButtonBounds != null) {
					    if (mdiButtonBounds[0].M(point) || mdiButtonBounds[1].M(point) || mdiButtonBounds[2].M(point)) {
						    flags[FlagMdiButtonHot] = true;
						    PaintMdiButtons();
						    return;
					    }
					    if (flags[FlagMdiButtonHot]) {
						    flags[FlagMdiButtonHot] = false;
						    PaintMdiButtons();
					    }
				    }
			    }
		    }
	    }

	    /// <summary>
	    /// Only a WParam of 42 triggers UL, and it does so after default processing.
	    /// </summary>
	    private void OnSettingChange(ref Message m) {
		    PL(ref m);
		    if (global::A.J.p(m.WParam) == 42) {
			    UL();
		    }
	    }

	    /// <summary>
	    /// Base processing runs first. Unless KJ is set, the window is marked as shown, and an MDI
	    /// child that becomes visible queues 0x3902, which reaches OnRefreshFrame. An MDI container
	    /// that can use glass gets transparency.
	    /// </summary>
	    private void OnShowWindow(ref Message m) {
		    base.QJ(ref m);
		    if (KJ == false) {
			    flags[FlagShown] = true;
                int shown = global::A.J.p(m.WParam);
			    if (flags[FlagMdiChild] && shown != 0) {
				    flags[FlagMdiChildShown] = true;
				    CD.B(m.HWnd, 0x3902u, 0, 0u);
			    }
			    if (CanUseGlass() && hostForm.IsMdiContainer) {
				    SetGlassTransparency(true);
			    }
			    // This forward is the overlay's only view of the message, because QJ returns
			    // before its general overlay forward for 0x0018.
			    if (overlay != null) {
				    overlay.MU(ref m);
			    }
		    }
	    }

	    /// <summary>
	    /// Runs PL and then queues 0x3902 to the window itself, which OnRefreshFrame handles.
	    /// </summary>
	    private void DefWndProcAndRefresh(ref Message m) {
		    PL(ref m);
		    CD.B(m.HWnd, 0x3902u, 0, 0u);
	    }

	    /// <summary>
	    /// The hit test is the low 16 bits of LParam. Only a frame with frameStyle.Z that is not
	    /// maximized gets the custom cursors: pairs 10/11, 12/15, 13/17 and 14/16 each choose one
	    /// of four ID cursors and return 1. All other hit tests get base processing.
	    /// </summary>
	    private void OnSetCursor(ref Message m) {
		    int hitTest = global::A.J.p(m.LParam) & 0xFFFF;
		    if (frameStyle.Z && sizeState != 2) {
			    switch (hitTest) {
			    case 10:
			    case 11:
				    CD.G(ID.V.B);
				    m.Result = new IntPtr(1);
				    break;
			    case 12:
			    case 15:
				    CD.G(ID.W.B);
				    m.Result = new IntPtr(1);
				    break;
			    case 13:
			    case 17:
				    CD.G(ID.T.B);
				    m.Result = new IntPtr(1);
				    break;
			    case 14:
			    case 16:
				    CD.G(ID.U.B);
				    m.Result = new IntPtr(1);
				    break;
			    default:
				    base.QJ(ref m);
				    break;
			    }
		    }
		    else {
			    base.QJ(ref m);
		    }
		    // Moving the cursor to any hit test other than 1 clears a dirty caption left by
		    // OnNcActivate or OnMinimized and queues an invalidating caption repaint, unless VH.X
		    // is set.
		    if (hitTest != 1 && flags[FlagCaptionDirty]) {
			    flags[FlagCaptionDirty] = false;
			    if (!VH.X) {
				    RequestCaptionRedraw(true);
			    }
		    }
	    }

	    /// <summary>
	    /// Masking with 0xFFF0 merges variants of the same command. For example, 0xF012 from
	    /// OnNcLeftButtonDown becomes 0xF010, and 0xF093 from AL becomes 0xF090.
	    /// </summary>
	    private void OnSysCommand(ref Message m) {
		    lastSysCommand = global::A.J.p(m.WParam) & 0xFFF0;
		    switch (lastSysCommand) {
		    // FlagMouseMenu is held only while base processing runs, so menu text drawn during
		    // that time gets the extra 0x100000 format bit in VS and MenuItem_DrawItem.
		    case 0xF090:
			    flags[FlagMouseMenu] = true;
			    base.QJ(ref m);
			    flags[FlagMouseMenu] = false;
			    break;
		    case 0xF020:
		    case 0xF030:
			    // The client size is recorded before the minimize or maximize runs, so OnMinimized
			    // can later send it back through 0x390B to OnRestoreClientSize.
			    restoreSize = hostForm.ClientSize;
			    if (!VH.X) {
				    if (frameStyle.H) {
					    PaintCaptionBar();
				    }
			    }
			    base.QJ(ref m);
			    break;
		    case 0xF010:
		    case 0xF120:
			    if (!VH.X) {
				    if (frameStyle.H) {
					    PaintCaptionBar();
				    }
			    }
			    base.QJ(ref m);
			    break;
		    // SL runs before the base processing of 0xF180. BL sends this command when caption
		    // button FK.W is released.
		    case 0xF180:
			    SL();
			    base.QJ(ref m);
			    break;
		    default:
			    base.QJ(ref m);
			    break;
		    }
	    }

	    /// <summary>
	    /// When QF holds, the minimum track size is overwritten after base processing. Width is the
	    /// larger of the system minimum and MinimumSize.Width. Height is UE + QE*2 + OD*2 + 1 plus
	    /// the JD and HD extras. Example: UE 30, QE 2, OD 4 gives 43.
	    /// </summary>
	    private void OnGetMinMaxInfo(ref Message m) {
		    base.QJ(ref m);
		    if (metrics.QF) {
			    CD.JC info = (CD.JC)Marshal.PtrToStructure(m.LParam, typeof(CD.JC));
			    Size size = SystemInformation.MinimumWindowSize;
			    int minWidth = size.Width;
			    // The JD extra adds twice its GD.TB value and the HD extra adds its GD.UB value,
			    // each only when its HE flag is set.
			    int minHeight = metrics.UE + metrics.QE * 2 + metrics.OD * 2 + 1;
			    if (metrics.JD.HE) {
				    minHeight += metrics.JD.GD.TB * 2;
			    }
			    if (metrics.HD.HE) {
				    minHeight += metrics.HD.GD.UB;
			    }
			    info.D.A = Math.Max(minWidth, hostForm.MinimumSize.Width);
			    info.D.B = Math.Max(minHeight, hostForm.MinimumSize.Height);
			    Marshal.StructureToPtr(info, m.LParam, false);
			    m.Result = IntPtr.Zero;
		    }
	    }

	    /// <summary>
	    /// The caption repaint is queued before base processing, and the new text is then read from
	    /// LParam into caption. With QF set, the text is painted directly when MJ is clear and VH.X
	    /// is set, and otherwise TL runs.
	    /// </summary>
	    private void OnSetText(ref Message m) {
		    if (!VH.X) {
			    RequestCaptionRedraw(true);
		    }
		    base.QJ(ref m);
		    caption = Marshal.PtrToStringAuto(m.LParam);
            // A maximized MDI child also sends 0x3918 to its parent, whose OnRedrawCaption appends
            // this child's text as " - [text]".
            if (hostForm.IsMdiChild && hostForm.WindowState == FormWindowState.Maximized && hostForm.MdiParent != null) {
                CD.B(hostForm.MdiParent.Handle, 0x3918u, 0, 0u);
            }

		    if (metrics.QF) {
			    if (!MJ && VH.X) {
				    PaintCaptionText(caption);
			    }
			    else {
				    TL();
			    }
		    }
	    }

	    /// <summary>
	    /// Only a WParam of 0 changes smallIcon, and a zero LParam clears it. Any icon change
	    /// queues a caption repaint without invalidation, unless VH.X is set.
	    /// </summary>
	    private void OnSetIcon(ref Message m) {
		    base.QJ(ref m);

		    if (global::A.J.p(m.WParam) == 0) {
			    smallIcon = m.LParam != IntPtr.Zero ? new LN(m.LParam) : null;
		    }
		    if (!VH.X) {
			    RequestCaptionRedraw(false);
		    }
	    }

	    /// <summary>
	    /// FlagCreated is set after PL returns, while FlagClosing in OnClose is set before PL runs,
	    /// so the close handling already sees the flag.
	    /// </summary>
	    private void OnCreate(ref Message m) {
		    PL(ref m);
		    flags[FlagCreated] = true;
	    }

	    private void OnClose(ref Message m) {
		    flags[FlagClosing] = true;
		    PL(ref m);
	    }

	    /// <summary>
	    /// LParam must hold a live GCHandle. The handle is not freed here, so it stays owned by the
	    /// sender. A target that is not a BH is ignored, but the result is still 1.
	    /// </summary>
	    private void OnPaintRequest(ref Message m) {
		    GCHandle handle = (GCHandle)m.LParam;
		    BH request = handle.Target as BH;
		    if (request != null) {
			    IP(request);
		    }
		    m.Result = new IntPtr(1);
	    }

	    private void OnRefreshFrame(ref Message m) {
		    SL();
		    m.Result = IntPtr.Zero;
	    }

	    /// <summary>
	    /// With VH.X only the text is repainted. When an MDI child is maximized and has non-empty
	    /// text, that text is appended: caption "Editor" and child "Doc1" give "Editor - [Doc1]".
	    /// Otherwise the whole caption bar is painted.
	    /// </summary>
	    private void OnRedrawCaption(ref Message m) {
		    if (VH.X) {
			    String text = caption;
			    Form activeChild = hostForm.IsMdiContainer ? hostForm.ActiveMdiChild : null;
			    if (activeChild != null && activeChild.WindowState == FormWindowState.Maximized && activeChild.Text != "") {
				    text += string.Format(" - [{0}]", activeChild.Text);
			    }
			    PaintCaptionText(text);
		    }
		    else {
			    PaintCaptionBar();
		    }
		    m.Result = IntPtr.Zero;
	    }

	    /// <summary>
	    /// RequestCaptionRedraw sends WParam 1, which repaints the caption bar of a captioned
	    /// frame, and RequestFrameRestore sends 0, which runs TL. Both send LParam 1 when
	    /// invalidation is wanted.
	    /// </summary>
	    private void OnRedrawCaptionState(ref Message m) {
		    if (global::A.J.p(m.WParam) == 1) {
			    if (frameStyle.H) {
				    PaintCaptionBar();
			    }
		    }
		    else {
			    TL();
		    }
		    // The CD.I call on the window runs only when LParam is 1.
		    if (global::A.J.p(m.LParam) == 1) {
                CD.I(m.HWnd, IntPtr.Zero, true);
		    }
		    m.Result = IntPtr.Zero;
	    }

	    /// <summary>
	    /// Posted by AttachFull when the handle is recreated. The overlay is refreshed first, then
	    /// the region is rebuilt from the window bounds.
	    /// </summary>
	    private void OnUpdateRegionRequest(ref Message m) {
		    overlay.FJ();
		    UpdateRegion(global::A.J.W(m.HWnd));
		    m.Result = IntPtr.Zero;
	    }

	    private void OnQueryActiveState(ref Message m) {
		    m.Result = new IntPtr((int)activeState);
	    }

	    /// <summary>
	    /// LParam carries restoreSize, packed by OnMinimized. The form is resized to that client
	    /// size plus frameMargins.Width and Height. Example: 400x300 with margins 8 and 38 gives
	    /// 408x338.
	    /// </summary>
	    private void OnRestoreClientSize(ref Message m) {
		    Size size = global::A.EJ.D(global::A.J.H(m.LParam));
		    hostForm.SetBounds(0, 0, size.Width + frameMargins.Width, size.Height + frameMargins.Height, BoundsSpecified.Size);
	    }

	    /// <summary>
	    /// WParam carries the border style and LParam the client size. The style is applied first
	    /// and the size second, so the new frameMargins values from OnStyleChanged are already in
	    /// place when the size is computed.
	    /// </summary>
	    private void OnSetBorderStyle(ref Message m) {
		    borderStyle = (FormBorderStyle)global::A.J.p(m.WParam);
		    Size size = global::A.EJ.D(global::A.J.H(m.LParam));
		    hostForm.FormBorderStyle = borderStyle;
		    hostForm.SetBounds(0, 0, size.Width + frameMargins.Width, size.Height + frameMargins.Height, BoundsSpecified.Size);
		    if (frameStyle.H) {
			    PaintCaptionBar();
		    }
            flags[FlagBorderChanging] = false;
	    }

	    /// <summary>
	    /// Re-hooks the current menu unless FlagUpdatingMenu is set. RefreshMenuBar and
	    /// OnInitMenuPopup hold that flag during their own menu changes.
	    /// </summary>
	    private void OnMenuChanged(ref Message m) {
		    if (!flags[FlagUpdatingMenu]) {
			    HookCurrentMenu();
		    }
		    m.Result = IntPtr.Zero;
	    }

	    /// <summary>
	    /// Turns glass on when it is possible and not yet active, then passes the overlay a copy of
	    /// the message renumbered to 0x0018.
	    /// </summary>
	    private void ApplyCompositionState(ref Message m) {
		    if (CanUseGlass() && !flags[FlagGlass]) {
			    SetGlassTransparency(true);
		    }
            
		    if (overlay != null) {
                Message activate = Message.Create(m.HWnd, 0x0018, m.WParam, m.LParam);
			    overlay.MU(ref activate);
		    }
	    }

	    /// <summary>
	    /// Finalizer path (disposing false): only the two region handles are freed. Dispose path:
	    /// the work runs only while KJ is false, and base.RJ runs last on every path.
	    /// </summary>
	    protected override void RJ(bool disposing) {
		    if (!disposing) {
			    if (windowRegion != IntPtr.Zero) {
				    CD.V(windowRegion);
			    }
			    if (clipRegion != IntPtr.Zero) {
				    CD.V(clipRegion);
			    }
		    }
		    else {
			    // Menus have drawing restored only when the form is recreating its handle. Glass
			    // and the window region are removed from the window only when it was not detached
			    // and the form is not being disposed.
			    if (KJ == false) {
				    hostForm.FormClosed -= new FormClosedEventHandler(Form_FormClosed);
				    hostForm.MdiChildActivate -= new EventHandler(Form_MdiChildActivate);
				    overlay.Dispose();
				    if (hookedMenus != null) {
					    UnhookAllMenus(hostForm.RecreatingHandle);
				    }
				    // Both checks are needed: after VJ has run, the window is already restored,
				    // and a disposing form no longer needs its region removed.
				    if (!flags[FlagDetached] && !hostForm.Disposing) {
					    if (flags[FlagGlass]) {
						    SetGlassTransparency(false);
					    }
					    if (windowRegion != IntPtr.Zero) {
						    CD.C(OJ, IntPtr.Zero, true);
					    }
				    }
				    if (windowRegion != IntPtr.Zero) {
					    CD.V(windowRegion);
				    }
				    if (clipRegion != IntPtr.Zero) {
					    CD.V(clipRegion);
				    }
				    // The references are cleared after the handles are freed, so no later call
				    // reaches the form or renderer through this instance.
				    hostForm = null;
				    mdiClient = null;
				    smallIcon = null;
				    overlay = null;
				    renderer = null;
				    currentMenu = null;
				    hookedMenus = null;
			    }
		    }
		    base.RJ(disposing);
	    }

	    /// <summary>
	    /// When the form closes and KJ is false, the overlay is turned off by setting HV to false
	    /// and refreshed with FJ.
	    /// </summary>
	    private void Form_FormClosed(object sender, FormClosedEventArgs e) {
		    if (KJ == false && overlay != null) {
			    overlay.HV = false;
			    overlay.FJ();
		    }
	    }

        /// <summary>
        /// When no MDI child is active any more, for example after the last one closes, 0x3902 is
        /// queued so OnRefreshFrame runs.
        /// </summary>
        private void Form_MdiChildActivate(object sender, EventArgs e) {
		    if (hostForm.ActiveMdiChild == null) {
			    CD.B(OJ, 0x3902u, 0, 0u);
		    }
	    }

	    /// <summary>
	    /// Measures each hooked top-level item on a canvas metrics.GD.TB wide and 64 high using
	    /// format 0x124. Width comes from the measured text; height is always MI.U(15).
	    /// </summary>
	    private void MenuItem_MeasureItem(object sender, MeasureItemEventArgs e) {
		    MenuItem item = (MenuItem)sender;
		    QJ canvas = renderer.IB(new Size(metrics.GD.TB, 64));
		    uint format = 0x124u;
		    Size textSize = canvas.TB(item.Text, renderer.OD, format);
		    e.ItemHeight = MI.U(15);
		    e.ItemWidth = textSize.Width;
	    }

	    /// <summary>
	    /// Draws one hooked item directly into the menu bar. The DC is clipped to metrics.CF
	    /// through clipRegion, the item is rendered on an off-screen canvas, and only its bounds
	    /// are copied. The finally block releases the DC even when drawing throws.
	    /// </summary>
	    private void MenuItem_DrawItem(object sender, DrawItemEventArgs e) {
		    MenuItem item = (MenuItem)sender;
		    IntPtr hdc = IntPtr.Zero;
		    try {
			    hdc = e.Graphics.GetHdc();
			    DJ menuBar = metrics.CF;
			    CD.S(clipRegion, menuBar.IB, menuBar.KB, menuBar.LB, menuBar.MB);
			    CD.zi(hdc, clipRegion);
			    WL itemState;
			    // State precedence: an inactive window, or a disabled or grayed item, gives WL.D.
			    // Selected and hot-lit items both give WL.B. All others give WL.A.
			    if (activeState == global::A.WK.B || (e.State & (DrawItemState.Disabled | DrawItemState.Grayed)) != 0) {
				    itemState = global::A.WL.D;
			    }
			    else if ((e.State & DrawItemState.Selected) != 0) {
				    itemState = global::A.WL.B;
			    }
			    else if ((e.State & DrawItemState.HotLight) != 0) {
				    itemState = global::A.WL.B;
			    }
			    else {
				    itemState = global::A.WL.A;
			    }
			    QJ canvas = renderer.IB(menuBar.SB);
			    // The item's Y is moved from menu coordinates to canvas coordinates: e.Bounds.Y -
			    // menuOrigin.O + menuBar.JB.
			    DJ itemBounds = new DJ(e.Bounds.X, e.Bounds.Y - menuOrigin.O + menuBar.JB, e.Bounds.Size);
			    renderer.MD(canvas, MK.C, itemBounds, itemState);
			    uint format = 0x125u;
			    // The 0x100000 bit is added outside a menu loop, or when the menu was opened with
			    // the mouse (FlagMouseMenu), as in VS.
			    if (!flags[FlagInMenuLoop] || flags[FlagMouseMenu]) {
				    format |= 0x100000u;
			    }
			    renderer.ND(canvas, MK.C, itemBounds, item.Text, format, itemState);
			    canvas.XB(hdc, itemBounds);
		    }
		    finally {
			    if (hdc != IntPtr.Zero) {
				    e.Graphics.ReleaseHdc(hdc);
			    }
		    }
	    }

	    /// <summary>
	    /// A disposed menu unsubscribes itself and leaves hookedMenus, so the table does not keep
	    /// it.
	    /// </summary>
	    private void Menu_Disposed(object sender, EventArgs e) {
		    if (!KJ && hookedMenus != null) {
			    MainMenu mainMenu = (MainMenu)sender;
			    mainMenu.Disposed -= new EventHandler(Menu_Disposed);
			    hookedMenus.Remove(sender);
		    }
	    }

	    /// <summary>
	    /// Attachment. It snapshots icon, text, size state, MDI status, menu presence, border style
	    /// and the class-style bit 0x200 (as FlagNoClose), then builds frameStyle and frameState.
	    /// Margins are computed before AttachBasic or AttachFull resizes the form.
	    /// </summary>
	    protected override void UJ(IntPtr handle) {
		    base.UJ(handle);
            IntPtr icon = CD.B(handle, 0x7Fu, 0, IntPtr.Zero);
            if (icon != IntPtr.Zero) {
                smallIcon = new LN(icon);
            }
		    caption = hostForm.Text;
		    if (hostForm.WindowState == FormWindowState.Maximized) {
			    sizeState = 2;
		    }
		    else if (hostForm.WindowState == FormWindowState.Minimized) {
			    sizeState = 1;
		    }
		    else {
			    sizeState = 0;
		    }
		    // These values are read again from the form on every attach, because the constructor's
		    // values may be stale once a handle exists.
		    flags[FlagMdiChild] = hostForm.IsMdiChild;
		    flags[FlagHasMenu] = HasMenuBar();
		    borderStyle = hostForm.FormBorderStyle;
		    // The class style is read with J.F at index -26; bit 0x200 disables the close button
		    // in PaintCaption and BL.
		    int classStyle = global::A.J.F(handle, -26);
		    flags[FlagNoClose] = (classStyle & 0x00000200) != 0;
		    // When frameStyle.F holds, the style is taken from the live window; otherwise it is
		    // built from the Form's properties by CreateStyleFromForm.
		    if (frameStyle.F) {
			    frameStyle = new XG(handle);
			    frameState = new YG(handle);
		    }
		    else {
			    frameStyle = CreateStyleFromForm(hostForm);
			    frameState = new YG(handle);
		    }
		    // Default menu bar height, replaced by UpdateMenuBarHeight when a menu exists and its
		    // height can be measured.
		    menuBarHeight = MI.U(15) - 1;
		    if (flags[FlagHasMenu]) {
			    UpdateMenuBarHeight();
		    }
		    frameMargins = GetFrameMargins(frameStyle, true);
		    // FlagAttaching stays set through both attach paths, so OnSize, OnNcCalcSize and
		    // OnStyleChanged skip region rebuilding, state refresh and caption repaints triggered
		    // by the resize.
		    flags[FlagAttaching] = true;
		    if (MJ) {
			    AttachBasic(handle);
		    }
		    else {
			    AttachFull(handle);
		    }
		    flags[FlagAttaching] = false;
	    }

	    /// <summary>
	    /// Grows the form by frameMargins around its current client size and builds the region from
	    /// a bounds value of only that width and height.
	    /// </summary>
	    private void AttachBasic(IntPtr handle) {
		    DJ bounds;
		    Size size = hostForm.ClientSize;
		    bounds = new DJ(size.Width + frameMargins.Width, hostForm.ClientSize.Height + frameMargins.Height);
		    WL(false);
		    hostForm.SetBounds(0, 0, bounds.TB, bounds.UB, BoundsSpecified.Size);
		    UpdateRegion(bounds);
	    }

	    /// <summary>
	    /// Full attach. It resizes normal windows that have a positive client size, positions a
	    /// maximized MDI child, builds or queues the region, enables the overlay for top-level
	    /// captioned frames, applies the back color and hooks the menu.
	    /// </summary>
	    private void AttachFull(IntPtr handle) {
		    Size size = hostForm.ClientSize;
		    WL(false);
		    SetDwmAttributes(false);
		    // A zero-sized or non-normal window is not resized here. For a normal MDI child, UL
		    // runs, and SL follows when the margins are not empty.
		    if (hostForm.WindowState == FormWindowState.Normal && size.Width > 0 && size.Height > 0) {
			    hostForm.SetBounds(0, 0, size.Width + frameMargins.Width, size.Height + frameMargins.Height, BoundsSpecified.Size);
			    if (flags[FlagMdiChild]) {
				    UL();
				    if (!frameMargins.IsEmpty()) {
					    SL();
				    }
			    }
		    }
		    else if (hostForm.WindowState == FormWindowState.Maximized && flags[FlagMdiChild] && hostForm.Created) {
			    DJ bounds = GetMdiMaximizedBounds();
			    UL(bounds);
		    }
		    // When CD.zb(handle) is false but the handle is being recreated for a captioned frame,
		    // the region build is deferred by posting 0x390D to OnUpdateRegionRequest.
		    if (CD.zb(handle)) {
			    UpdateRegion(global::A.J.W(handle));
		    }
		    else if (hostForm.RecreatingHandle && frameStyle.H) {
			    CD.B(handle, 0x390Du, 0, 0u);
		    }
		    if (frameStyle.PB && !frameStyle.I && hostForm.TopLevel) {
			    overlay.DJ(true);
		    }
		    ApplySkinBackColor();
		    if (flags[FlagHasMenu]) {
			    HookCurrentMenu();
		    }
		    if (hostForm.Visible) {
			    hostForm.Invalidate();
		    }
	    }

	    /// <summary>
	    /// Detachment. The client size is captured before anything changes, and the form is later
	    /// resized so that this client size is kept with NS margins. The overlay is turned off,
	    /// menus get their drawing restored, and the region and glass are removed.
	    /// </summary>
	    protected override void VJ(IntPtr handle) {
		    base.VJ(handle);
		    // Read first, because the region and style changes below may change the client size.
		    Size size = hostForm.ClientSize;
		    overlay.HV = false;
		    overlay.FJ();
		    if (hookedMenus != null) {
			    UnhookAllMenus(true);
		    }
		    if (windowRegion != IntPtr.Zero) {
			    CD.V(windowRegion);
			    windowRegion = IntPtr.Zero;
			    if (flags[FlagGlass]) {
				    SetGlassTransparency(false);
			    }
			    CD.C(OJ, IntPtr.Zero, true);
		    }
		    WL(true);
		    SetDwmAttributes(true);
		    // Only a normal window (sizeState 0) is resized. A maximized MDI child is positioned
		    // with GetMdiMaximizedBoundsUnskinned, and any other state goes to UL.
		    if (sizeState == 0) {
			    Margins margins = NS(frameStyle, true);
			    hostForm.SetBounds(0, 0, size.Width + margins.Width, size.Height + margins.Height, BoundsSpecified.Size);
		    }
		    else if (sizeState == 2 && flags[FlagMdiChild]) {
			    DJ bounds = GetMdiMaximizedBoundsUnskinned();
			    UL(bounds);
		    }
		    else {
			    UL();
		    }
		    if (flags[FlagHasMenu]) {
			    SL();
		    }
		    hostForm.Invalidate();
		    RestoreBackColor();
	    }

	    /// <summary>
	    /// Passes straight to the base class. OnNcCalcSize relies on it to compute the client
	    /// rectangle inside the window size.
	    /// </summary>
	    protected override void TK(DJ bounds, ref DJ client) {
		    base.TK(bounds, ref client);
	    }

	    /// <summary>
	    /// Post-processes the base hit test. With buttons disabled, only hit tests 8, 9, 20 and 21
	    /// survive and everything else becomes 0.
	    /// </summary>
	    protected override void VK(EJ point, out int hitTest) {
		    base.VK(point, out hitTest);
		    if (!flags[FlagButtonsEnabled]) {
			    switch (hitTest) {
			    case 8:
			    case 9:
			    case 20:
			    case 21:
				    break;
			    default:
				    hitTest = 0;
				    break;
			    }
		    }
		    // A frame without frameStyle.Z turns hit tests 10 to 17 into 18, so sizing edges act
		    // as one area. Example: 12 becomes 18. A value already set to 0 by the block above
		    // stays 0.
		    if (!frameStyle.Z && (hitTest >= 10 && hitTest < 18)) {
			    hitTest = 18;
		    }
	    }

	    /// <summary>
	    /// Metrics are refreshed after the base layout, so the UpdateMetrics setters run on the
	    /// finished layout.
	    /// </summary>
	    protected override void UK(KH layout) {
		    base.UK(layout);
		    UpdateMetrics(layout);
	    }

	    /// <summary>
	    /// Chooses the painter in the same order UpdateMetrics chooses the metrics setter, so the
	    /// painter always reads the metric set built for it. The minimized MDI caption returns
	    /// before base.SK; all other painters call it afterwards.
	    /// </summary>
	    protected override void SK(QJ canvas, DJ bounds, IntPtr hdc) {
		    if (!frameStyle.H) {
			    PaintBorder(canvas, bounds, hdc);
		    }
		    else if (frameStyle.JB) {
			    PaintToolCaption(canvas, bounds, hdc);
		    }
		    else {
                // This branch is reached only when frameStyle.H holds and frameStyle.JB does not.
                if (flags[FlagMdiChild] && frameState.I) {
				    PaintMinimizedMdiCaption(canvas, bounds, hdc);
				    return;
			    }
			    PaintCaption(canvas, bounds, hdc);
		    }
            base.SK(canvas, bounds, hdc);
	    }

	    /// <summary>
	    /// Fills the clip with the back color. KnownColor.Control uses renderer.LB, other colors
	    /// with FB set are looked up by known color through renderer KB, and the rest are used as
	    /// they are. A background image is drawn over the fill through AM using the display
	    /// rectangle.
	    /// </summary>
	    private void PaintFormBackground(QJ canvas, DJ bounds, DJ clip) {

		    TI backColor = new TI(hostForm.BackColor);
		    if (backColor.GB == KnownColor.Control) {
			    canvas.NB(clip, renderer.LB);
		    }
		    else if (backColor.FB) {
			    canvas.NB(clip, ((D)renderer).KB(backColor.GB));
		    }
		    else {
			    canvas.NB(clip, backColor);
		    }
		    if (hostForm.BackgroundImage != null) {
			    DJ display = global::A.DJ.H(hostForm.DisplayRectangle);
			    AM(canvas, display, clip, display.OB);
		    }
	    }

	    /// <summary>
	    /// Same fill as PaintFormBackground. OnEraseBackground and IP call it, and it is internal
	    /// so other classes can use it as well.
	    /// </summary>
	    internal void GN(QJ canvas, DJ bounds, DJ clip) {
		    TI backColor = new TI(hostForm.BackColor);
		    if (backColor.GB == KnownColor.Control) {
			    canvas.NB(clip, renderer.LB);
		    }
		    else if (backColor.FB) {
			    canvas.NB(clip, ((D)renderer).KB(backColor.GB));
		    }
		    else {
			    canvas.NB(clip, backColor);
		    }
		    if (hostForm.BackgroundImage != null) {
			    DJ display = global::A.DJ.H(hostForm.DisplayRectangle);
			    AM(canvas, display, clip, display.OB);
		    }
	    }

	    /// <summary>
	    /// With skinning active, GN paints into the request's G canvas limited to request.I.
	    /// Otherwise the window is sent 0x318 with the canvas's JC and 4, which reaches
	    /// OnPrintClient and its default handling.
	    /// </summary>
	    internal void IP(BH request) {
		    if (renderer.RB && DM) {
			    DJ bounds = global::A.J.Y(OJ);
			    GN(request.G, bounds, request.I);
		    }
		    else {
			    // The else branch relies on OnPrintClient's default path because renderer.RB and
			    // DM failed in this same condition.
			    CD.za(OJ, 0x318u, request.G.JC, new IntPtr(4));
		    }
	    }

	    /// <summary>
	    /// Tracks the hot caption button on mouse move. Hit tests 8, 9, 20 and 21 map to FK.O,
	    /// FK.Q, FK.R and FK.W; any other hit test means no button.
	    /// </summary>
	    protected override void ZK(EJ point, MouseButtons buttons, int hitTest) {
		    base.ZK(point, buttons, hitTest);
		    FK button = FK.A;
		    switch (hitTest) {
		    case 8:
			    button = FK.O;
			    break;
		    case 9:
			    button = FK.Q;
			    break;
		    case 20:
			    button = FK.R;
			    break;
		    case 21:
			    button = FK.W;
			    break;
		    }
		    // Repainting happens only when the hot button changes. The old button returns to ZK.A
		    // and the new one shows ZK.B.
		    if (button != hotButton) {
			    if (hotButton != FK.A) {
				    PaintCaptionButton(hotButton, global::A.ZK.A);
			    }
			    if (button != FK.A) {
				    PaintCaptionButton(button, global::A.ZK.B);
			    }
			    hotButton = button;
		    }
	    }

	    /// <summary>
	    /// A left press over a hot button shows it pressed (ZK.C). With no hot button, hit test 3
	    /// sends system command 0xF093, which OnSysCommand masks to 0xF090 and handles with
	    /// FlagMouseMenu set.
	    /// </summary>
	    protected override void AL(EJ point, MouseButtons buttons, int hitTest) {
		    base.AL(point, buttons, hitTest);
		    if (buttons == MouseButtons.Left) {
			    if (hotButton != FK.A) {
				    PaintCaptionButton(hotButton, global::A.ZK.C);
			    }
			    else if (hitTest == 3) {
				    // The point is passed through J.S and packed by J.I before it is sent.
				    CD.B(OJ, 0x112u, 0xF093, global::A.J.I(global::A.J.S(OJ, point)));
			    }
		    }
	    }

	    /// <summary>
	    /// Acts on left-button release. A hot button returns to ZK.B and, when buttons are enabled,
	    /// its command is sent. Hit tests 30 to 32 act on the active MDI child, and a right click
	    /// on hit test 2 sends 0x7B to the window.
	    /// </summary>
	    protected override void BL(EJ point, MouseButtons buttons, int hitTest) {
		    base.BL(point, buttons, hitTest);
		    if (buttons == MouseButtons.Left && hotButton != FK.A) {
			    PaintCaptionButton(hotButton, global::A.ZK.B);
			    if (flags[FlagButtonsEnabled]) {
				    switch (hotButton) {
				    case FK.P:
					    break;
				    case FK.O:
					    // Minimize needs frameStyle.S and maximize needs frameStyle.R. The
					    // minimize button sends 0xF120 on a minimized window and 0xF020 otherwise;
					    // the maximize button sends 0xF120 on a maximized window and 0xF030
					    // otherwise.
					    if (!frameStyle.S) {
						    break;
					    }
					    if (hostForm.WindowState != FormWindowState.Minimized) {
						    CD.B(OJ, 0x112u, 0xF020, IntPtr.Zero);
					    }
					    else {
						    CD.B(OJ, 0x112u, 0xF120, IntPtr.Zero);
					    }
					    break;
				    case FK.Q:
					    if (!frameStyle.R) {
						    break;
					    }
					    if (hostForm.WindowState == FormWindowState.Maximized) {
						    CD.B(OJ, 0x112u, 0xF120, IntPtr.Zero);
					    }
					    else {
						    CD.B(OJ, 0x112u, 0xF030, IntPtr.Zero);
					    }
					    break;
				    case FK.R:
					    if (!flags[FlagNoClose]) {
						    CD.B(OJ, 0x112u, 0xF060, IntPtr.Zero);
					    }
					    break;
				    case FK.W:
					    CD.B(OJ, 0x112u, 0xF180, IntPtr.Zero);
					    break;
				    }
			    }
		    }
		    else if (buttons == MouseButtons.Left && hitTest == 5) {
			    // A left release on hit test 5 returns without doing anything.
			    return;
		    }
		    else if (buttons == MouseButtons.Left && (hitTest >= 30 && hitTest <= 32)) {
			    // Without an active MDI child these hit tests do nothing. The close on 32 is
			    // skipped when the child's class style has bit 0x200, the same test UJ uses for
			    // FlagNoClose.
			    if (hostForm.ActiveMdiChild != null) {
				    if (hitTest == 30) {
					    hostForm.ActiveMdiChild.WindowState = FormWindowState.Minimized;
				    }
				    else if (hitTest == 31) {
					    hostForm.ActiveMdiChild.WindowState = FormWindowState.Normal;
				    }
				    else if (hitTest == 32) {
					    int classStyle = global::A.J.F(hostForm.ActiveMdiChild.Handle, -26);
					    if ((classStyle & 0x00000200) == 0) {
						    hostForm.ActiveMdiChild.Close();
					    }
				    }
			    }
		    }
		    else if (buttons == MouseButtons.Right && hitTest == 2) {
			    // The 0x7B message is sent between two CD.M calls, first with OJ and then with
			    // IntPtr.Zero.
			    CD.M(OJ);
			    CD.za(OJ, 0x7Bu, OJ, global::A.J.I(global::A.J.S(OJ, point)));
			    CD.M(IntPtr.Zero);
		    }
	    }

	    /// <summary>
	    /// Clears hover state when the mouse leaves and WO is false: a hot button is repainted in
	    /// ZK.A before hotButton is cleared.
	    /// </summary>
	    protected override void DL() {
		    base.DL();
		    if (!WO) {
			    if (hotButton != FK.A) {
				    PaintCaptionButton(hotButton, global::A.ZK.A);
			    }
			    hotButton = FK.A;
		    }
	    }

	    /// <summary>
	    /// Marks the caption dirty. For a frame with frameState.L that also has frameState.F or G,
	    /// or a menu bar taller than the default, the size saved in restoreSize is sent as 0x390B
	    /// to OnRestoreClientSize.
	    /// </summary>
	    private void OnMinimized(uint positionFlags) {
		    flags[FlagCaptionDirty] = true;
		    if (frameState.L) {
			    // The MI.U(15) - 1 comparison matches the default that UJ assigns to
			    // menuBarHeight.
			    if (frameState.F || frameState.G || menuBarHeight > MI.U(15) - 1) {
				    CD.C(OJ, 0x390Bu, IntPtr.Zero, global::A.J.I(global::A.EJ.D(restoreSize)));
			    }
		    }
		    if (!VH.X) {
			    RequestCaptionRedraw(true);
		    }
	    }

	    /// <summary>
	    /// Copies frameState G and F into the layout's JD and HD before choosing one of four metric
	    /// sets. The choice order must match SK so that metrics and painter agree.
	    /// </summary>
	    private void UpdateMetrics(KH layout) {
		    layout.JD.HE = frameState.G;
		    layout.HD.HE = frameState.F;
		    if (!frameStyle.H) {
			    SetBorderOnlyMetrics();
		    }
		    else if (frameStyle.JB) {
			    SetToolCaptionMetrics();
		    }
		    else if (flags[FlagMdiChild] && frameState.I) {
			    SetMinimizedMdiMetrics();
		    }
		    else {
			    SetCaptionMetrics();
		    }
	    }

	    /// <summary>
	    /// Captioned frame. Caption sizes come from the renderer's LE, BE, CE and DE. Border width
	    /// OD depends on frameStyle.Z and whether frameState.J holds.
	    /// </summary>
	    private void SetCaptionMetrics() {
		    metrics.QF = true;
		    metrics.VE = renderer.LE;
		    metrics.TE = renderer.BE;
		    metrics.UE = renderer.CE;
		    metrics.PE = renderer.DE;
		    metrics.WE = false;
		    // When frameState.J holds, border width uses the PI constants (EG or DG); otherwise it
		    // uses the renderer's FE or GE.
		    if (frameStyle.Z) {
			    metrics.ZF = true;
			    if (frameState.J) {
				    metrics.OD = PI.EG;
			    }
			    else {
				    metrics.OD = renderer.FE;
			    }
		    }
		    else {
			    metrics.ZF = false;
			    if (frameState.J) {
				    metrics.OD = PI.DG;
			    }
			    else {
				    metrics.OD = renderer.GE;
			    }
		    }
		    metrics.VF = false;
		    metrics.TF = false;
		    metrics.UF = false;
		    metrics.WF = false;
		    metrics.XF = false;
		    metrics.YF = FormWindowState.Normal;
		    // Caption state is maximized only when frameState.J holds, frameStyle.I does not, and
		    // the form has no MaximumSize.
		    if (frameState.J && !frameStyle.I) {
			    if (hostForm.MaximumSize.IsEmpty) {
				    metrics.YF = FormWindowState.Maximized;
			    }
		    }
		    // With frameStyle.T the close button is shown. Minimize and maximize appear together
		    // when either S or R holds, because PaintCaption draws the one that is not allowed as
		    // disabled. Otherwise WF follows frameStyle.EB.
		    if (frameStyle.T) {
			    metrics.VF = true;
			    if (frameStyle.S || frameStyle.R) {
				    metrics.TF = true;
				    metrics.UF = true;
			    }
			    else {
				    metrics.WF = frameStyle.EB;
			    }
			    metrics.XF = hostForm.ShowIcon;
		    }
		    // When renderer.EE holds, every visible button's size is asked from renderer.XD for
		    // its slot.
		    if (renderer.EE) {
			    metrics.WE = true;
			    if (metrics.TF) {
				    metrics.XE = renderer.XD(FK.O, metrics.EF);
			    }
			    if (metrics.UF) {
				    metrics.YE = renderer.XD(FK.Q, metrics.FF);
			    }
			    if (metrics.VF) {
				    metrics.ZE = renderer.XD(FK.R, metrics.GF);
			    }
			    if (metrics.WF) {
				    metrics.AF = renderer.XD(FK.W, metrics.HF);
			    }
		    }
		    metrics.SE = menuBarHeight;
		    metrics.RF = flags[FlagHasMenu];
		    metrics.SF = HasMdiMenuButtons();
		    // QE is PI.HG when frameStyle.FB holds and 0 otherwise. The same rule appears in the
		    // other setters.
		    if (frameStyle.FB) {
			    metrics.QE = PI.HG;
		    }
		    else {
			    metrics.QE = 0;
		    }
	    }

	    /// <summary>
	    /// Tool-window caption. Minimize, maximize, help and icon are off, and only the close
	    /// button follows frameStyle.T. Caption sizes come from the renderer's ME, HE, IE and JE.
	    /// </summary>
	    private void SetToolCaptionMetrics() {
		    metrics.QF = true;
		    metrics.VF = false;
		    metrics.TF = false;
		    metrics.UF = false;
		    metrics.WF = false;
		    metrics.XF = false;
		    metrics.YF = FormWindowState.Normal;
		    metrics.WE = false;
		    if (frameState.J && !frameStyle.I) {
			    if (hostForm.MaximumSize.IsEmpty) {
				    metrics.YF = FormWindowState.Maximized;
			    }
		    }
		    if (frameStyle.Z) {
			    metrics.ZF = true;
			    if (frameState.J) {
				    metrics.OD = PI.EG;
			    }
			    else {
				    metrics.OD = renderer.FE;
			    }
		    }
		    else {
			    metrics.ZF = false;
			    if (frameState.J) {
				    metrics.OD = PI.DG;
			    }
			    else {
				    metrics.OD = renderer.GE;
			    }
		    }
		    if (frameStyle.FB) {
			    metrics.QE = PI.HG;
		    }
		    else {
			    metrics.QE = 0;
		    }
		    metrics.VE = renderer.ME;
		    metrics.TE = renderer.HE;
		    metrics.UE = renderer.IE;
		    metrics.PE = renderer.JE;
		    if (frameStyle.T) {
			    metrics.VF = true;
		    }
		    metrics.SE = menuBarHeight;
		    metrics.RF = flags[FlagHasMenu];
		    metrics.SF = HasMdiMenuButtons();
	    }

	    /// <summary>
	    /// Minimized MDI child. There is no menu, no border width and no margin. The caption height
	    /// is the smaller of renderer.CE and the system's minimized window height.
	    /// </summary>
	    private void SetMinimizedMdiMetrics() {
		    metrics.YF = FormWindowState.Minimized;
		    metrics.QF = true;
		    metrics.RF = false;
		    metrics.SF = false;
		    metrics.OD = 0;
		    metrics.QE = 0;
		    metrics.WE = false;
		    metrics.ZF = false;

		    int minimizedHeight = SystemInformation.MinimizedWindowSize.Height;
		    metrics.VE = Margins.Empty;
		    metrics.TE = renderer.BE;
		    metrics.UE = renderer.CE;
		    // Example: CE 30 with a minimized height of 22 gives 22, and CE 18 gives 18.
		    if (metrics.UE < minimizedHeight) {
			    metrics.UE = renderer.CE;
		    }
		    else {
			    metrics.UE = minimizedHeight;
		    }
		    metrics.PE = renderer.DE;
		    metrics.VF = false;
		    metrics.TF = false;
		    metrics.UF = false;
		    metrics.WF = false;
		    metrics.XF = false;
		    if (frameStyle.T) {
			    metrics.VF = true;
			    if (frameStyle.S || frameStyle.R) {
				    metrics.TF = true;
				    metrics.UF = true;
			    }
			    else {
				    metrics.WF = frameStyle.EB;
			    }
			    metrics.XF = hostForm.ShowIcon;
		    }
		    if (renderer.EE) {
			    metrics.WE = true;
			    if (metrics.TF) {
				    metrics.XE = renderer.XD(FK.O, metrics.EF);
			    }
			    if (metrics.UF) {
				    metrics.YE = renderer.XD(FK.Q, metrics.FF);
			    }
			    if (metrics.VF) {
				    metrics.ZE = renderer.XD(FK.R, metrics.GF);
			    }
			    if (metrics.WF) {
				    metrics.AF = renderer.XD(FK.W, metrics.HF);
			    }
		    }
	    }

	    /// <summary>
	    /// Frame without a caption. QF is false and the caption sizes are zero. Border width is
	    /// renderer.FE for Z, renderer.GE for HB, 1 for G and 0 otherwise.
	    /// </summary>
	    private void SetBorderOnlyMetrics() {
		    metrics.YF = FormWindowState.Normal;
		    metrics.QF = false;
		    metrics.TE = 0;
		    metrics.OD = 0;
		    metrics.PE = Size.Empty;
		    metrics.VE = Margins.Empty;
		    metrics.WE = false;
		    if (frameStyle.Z) {
			    metrics.OD = renderer.FE;
		    }
		    else if (frameStyle.HB) {
			    metrics.OD = renderer.GE;
		    }
		    else if (frameStyle.G) {
			    metrics.OD = 1;
		    }
		    else {
			    metrics.OD = 0;
		    }
		    metrics.SE = menuBarHeight;
		    metrics.RF = flags[FlagHasMenu];
		    metrics.SF = HasMdiMenuButtons();
		    if (frameStyle.FB) {
			    metrics.QE = PI.HG;
		    }
		    else {
			    metrics.QE = 0;
		    }
	    }

	    /// <summary>
	    /// Maps a style back to a FormBorderStyle, checking JB before Z, then IB, then FB. Example:
	    /// G and Z without JB give Sizable. A style without G always gives None.
	    /// </summary>
	    private FormBorderStyle GetBorderStyle(XG style) {
		    if (style.G) {
			    if (style.JB) {
				    if (style.Z) {
					    return (FormBorderStyle.SizableToolWindow);
				    }
				    return (FormBorderStyle.FixedToolWindow);
			    }
			    if (style.Z) {
				    return (FormBorderStyle.Sizable);
			    }
			    if (style.IB) {
				    return (FormBorderStyle.FixedDialog);
			    }
			    if (style.FB) {
				    return (FormBorderStyle.Fixed3D);
			    }
			    return (FormBorderStyle.FixedSingle);
		    }
		    return (FormBorderStyle.None);
	    }

	    /// <summary>
	    /// Returns the Left and Top of the same margin sum NS builds from frameStyle, without the
	    /// menu and scroll bar terms. OnEnterMenuLoop and UpdateMenuBarHeight store it in
	    /// menuOrigin.
	    /// </summary>
	    private EJ GetMenuOrigin() {
		    Margins margins = new Margins(0);
		    if (frameStyle.FB) {
			    margins.Offset(PI.HG);
		    }
		    if (frameStyle.H) {
			    margins.Top += (frameStyle.JB ? MI.U(51) : MI.U(4));
		    }
		    if (frameStyle.Z) {
			    margins.Offset(MI.U(32));
		    }
		    else if (frameStyle.HB) {
			    margins.Offset(MI.U(7));
		    }
		    else if (frameStyle.G) {
			    margins.Offset(1);
		    }
		    return (new EJ(margins.Left, margins.Top));
	    }

	    /// <summary>
	    /// Margins used while skinned. FB adds PI.HG, a caption adds renderer.CE + 1 (IE + 1 for
	    /// JB), the border adds FE, GE or 1, and a menu adds menuBarHeight. Example: CE 24 and a
	    /// 19-high menu add 25 and 19 to Top.
	    /// </summary>
	    private Margins GetFrameMargins(XG style, bool includeScrollBars) {
		    Margins margins = new Margins(0);
		    if (style.FB) {
			    margins.Offset(PI.HG);
		    }
		    if (style.H) {
			    if (!style.JB) {
				    margins.Top += (renderer.CE + 1);
			    }
			    else {
				    margins.Top += (renderer.IE + 1);
			    }
		    }
		    if (style.Z) {
			    margins.Offset(renderer.FE);
		    }
		    else if (style.HB) {
			    margins.Offset(renderer.GE);
		    }
		    else if (style.G) {
			    margins.Offset(1);
		    }
		    // Either a real menu bar or MDI buttons on the menu bar reserve its height.
		    if (HasMenuBar() || HasMdiMenuButtons()) {
			    margins.Top += menuBarHeight;
		    }
		    // Scroll bar widths (renderer.GC on Left, renderer.HC on Bottom) are added only when
		    // includeScrollBars is true; GetMdiMaximizedBounds passes false.
		    if (style.P) {
			    if (includeScrollBars) {
				    margins.Left += renderer.GC;
			    }
		    }
		    if (style.O) {
			    if (includeScrollBars) {
				    margins.Bottom += renderer.HC;
			    }
		    }
		    return (margins);
	    }

	    /// <summary>
	    /// Margins from the fixed MI.U values instead of the renderer. VJ and
	    /// GetMdiMaximizedBoundsUnskinned use them when the skin is removed.
	    /// </summary>
	    internal Margins NS(XG style, bool includeScrollBars) {
		    Margins margins = new Margins(0);
		    if (style.FB) {
			    margins.Offset(PI.HG);
		    }
		    if (style.H) {
			    margins.Top += (style.JB ? MI.U(51) : MI.U(4));
		    }
		    if (style.Z) {
			    margins.Offset(MI.U(32));
		    }
		    else if (style.HB) {
			    margins.Offset(MI.U(7));
		    }
		    else if (style.G) {
			    margins.Offset(1);
		    }
		    if (HasMenuBar() || HasMdiMenuButtons()) {
			    margins.Top += MI.U(15);
		    }
		    if (style.P) {
			    if (includeScrollBars) {
				    margins.Left += MI.U(2);
			    }
		    }
		    if (style.O) {
			    if (includeScrollBars) {
				    margins.Bottom += MI.U(3);
			    }
		    }
		    return (margins);
	    }

	    /// <summary>
	    /// Starts from the MdiClient bounds and passes this frame's margins, without scroll bars,
	    /// to P. Then Q receives the difference between the renderer border and the PI constant.
	    /// Returns DJ.K when the parent has no MdiClient.
	    /// </summary>
	    private DJ GetMdiMaximizedBounds() {
		    MdiClient client = FindMdiClient(hostForm.MdiParent);
		    if (client != null) {
			    Margins margins = GetFrameMargins(frameStyle, false);
			    DJ bounds = global::A.J.W(client.Handle);
			    bounds.P(margins);
			    if (frameStyle.Z) {
				    bounds.Q(renderer.FE - PI.EG);
			    }
			    else {
				    bounds.Q(renderer.GE - PI.DG);
			    }
			    // Both LB and MB shrink by twice PI.HG. GetMdiMaximizedBoundsUnskinned applies the
			    // same subtraction.
			    bounds.LB -= PI.HG * 2;
			    bounds.MB -= PI.HG * 2;
			    return (bounds);
		    }
		    return (global::A.DJ.K);
	    }

	    /// <summary>
	    /// Same steps as GetMdiMaximizedBounds, but with NS margins and without the Q border
	    /// adjustment.
	    /// </summary>
	    private DJ GetMdiMaximizedBoundsUnskinned() {
		    MdiClient client = FindMdiClient(hostForm.MdiParent);
		    if (client != null) {
			    Margins margins = NS(frameStyle, false);
			    DJ bounds = global::A.J.W(client.Handle);
			    bounds.P(margins);
			    bounds.LB -= PI.HG * 2;
			    bounds.MB -= PI.HG * 2;
			    return (bounds);
		    }
		    return (global::A.DJ.K);
	    }

	    /// <summary>
	    /// Builds a style from XG.QB using Form properties. Each border style sets 0x00C00000,
	    /// which is 0x00800000 | 0x00400000, and may add extra D or E bits. Maximize, minimize and
	    /// control box each add their own bit.
	    /// </summary>
	    private XG CreateStyleFromForm(Form form) {
		    XG style = XG.QB;
		    // A form counts as captioned when it has a control box or non-empty text. The text is
		    // read from hostForm, which is the form UJ passes in.
		    bool hasCaption = (form.ControlBox || (hostForm.Text != null && hostForm.Text != ""));
		    switch (form.FormBorderStyle) {
		    case FormBorderStyle.FixedSingle:
			    style.D |= 0x00C00000;
			    break;
		    case FormBorderStyle.FixedDialog:
			    style.D |= 0x00C00000;
			    style.E |= 0x00000001;
			    break;
		    case FormBorderStyle.Fixed3D:
			    style.D |= 0x00C00000;
			    style.E |= 0x00000200;
			    break;
		    case FormBorderStyle.Sizable:
			    style.D |= 0x00C00000;
			    style.D |= 0x00040000;
			    break;
		    case FormBorderStyle.FixedToolWindow:
			    style.D |= 0x00C00000;
			    style.E |= 0x00000080;
			    break;
		    case FormBorderStyle.SizableToolWindow:
			    style.D |= 0x00C00000;
			    style.D |= 0x00040000;
			    style.E |= 0x00000080;
			    break;
		    case FormBorderStyle.None:
			    break;
		    }
		    if (form.MaximizeBox) {
			    style.D |= 0x00010000;
		    }
		    if (form.MinimizeBox) {
			    style.D |= 0x00020000;
		    }
		    if (form.ControlBox) {
			    style.D |= 0x00080000;
		    }
		    // Without a caption, only the 0x00400000 half of 0x00C00000 is removed, so 0x00800000
		    // stays set.
		    if (!hasCaption) {
			    style.D &= ~0x00400000;
		    }
		    return (style);
	    }

	    /// <summary>
	    /// Draws a normal caption. The menu bar comes first, then the caption and side frame
	    /// pieces, the text and the buttons. The button states normal and disabled switch to their
	    /// inactive variants when activeState is not WK.A.
	    /// </summary>
	    private void PaintCaption(QJ canvas, DJ bounds, IntPtr hdc) {
		    ZK normal = activeState == global::A.WK.A ? global::A.ZK.A : global::A.ZK.E;
		    ZK disabled = activeState == global::A.WK.A ? global::A.ZK.D : global::A.ZK.H;
		    DJ captionBounds = metrics.BF;
		    String text = caption;
		    Form activeChild = hostForm.IsMdiContainer ? hostForm.ActiveMdiChild : null;
		    if (metrics.RF || metrics.SF) {
			    VS(canvas, activeChild);
		    }
		    if (activeChild != null && activeChild.WindowState == FormWindowState.Maximized && activeChild.Text != "") {
			    text += string.Format(" - [{0}]", activeChild.Text);
		    }
		    // A maximized window (sizeState 2) uses caption part FK.E and draws the side pieces
		    // only when MaximumSize is set; otherwise it uses FK.A with all side pieces.
		    if (sizeState == 2) {
			    renderer.QD(canvas, captionBounds, FK.E, activeState);
			    if (!hostForm.MaximumSize.IsEmpty) {
				    renderer.QD(canvas, metrics.NF, FK.G, activeState);
				    renderer.QD(canvas, metrics.PF, FK.I, activeState);
				    renderer.QD(canvas, metrics.OF, FK.H, activeState);
				    if (frameStyle.FB) {
					    renderer.SD(canvas, metrics.RE, GH.C);
				    }
			    }
		    }
		    else {
			    renderer.QD(canvas, captionBounds, FK.A, activeState);
			    renderer.QD(canvas, metrics.NF, FK.G, activeState);
			    renderer.QD(canvas, metrics.PF, FK.I, activeState);
			    renderer.QD(canvas, metrics.OF, FK.H, activeState);
			    if (frameStyle.FB) {
				    renderer.SD(canvas, metrics.RE, GH.C);
			    }
		    }
		    // The caption text is drawn over metrics.BF within metrics.DF. This includes the " -
		    // [child]" suffix when an MDI child is maximized and has non-empty text.
		    renderer.UD(canvas, metrics.BF, metrics.DF, FK.A, text, activeState);
		    bool canMinimize = frameStyle.S;
		    bool canMaximize = frameStyle.R;
		    if (metrics.VF) {
			    renderer.VD(canvas, metrics.GF, FK.R, !flags[FlagNoClose] ? normal : disabled);
		    }
		    if (metrics.TF) {
			    renderer.VD(canvas, metrics.EF, FK.O, canMinimize ? normal : disabled);
		    }
		    if (metrics.UF) {
			    // With frameState.J the maximize slot shows FK.U instead of FK.Q; the same choice
			    // is made in PaintCaptionButton.
			    if (frameState.J) {
				    renderer.VD(canvas, metrics.FF, FK.U, canMaximize ? normal : disabled);
			    }
			    else {
				    renderer.VD(canvas, metrics.FF, FK.Q, canMaximize ? normal : disabled);
			    }
		    }
		    if (metrics.WF) {
			    renderer.VD(canvas, metrics.HF, FK.W, normal);
		    }
		    if (metrics.XF) {
			    renderer.TD(canvas, metrics.IF, smallIcon, activeState);
		    }
	    }

	    /// <summary>
	    /// Tool-window caption built from the FK.B, FK.J, FK.L and FK.K pieces. The only button it
	    /// draws is close (FK.S).
	    /// </summary>
	    private void PaintToolCaption(QJ canvas, DJ bounds, IntPtr hdc) {
		    String text = caption;
		    Form activeChild = hostForm.IsMdiContainer ? hostForm.ActiveMdiChild : null;
		    ZK normal = activeState == global::A.WK.A ? global::A.ZK.A : global::A.ZK.E;
		    ZK disabled = activeState == global::A.WK.A ? global::A.ZK.D : global::A.ZK.H;
		    if (metrics.RF || metrics.SF) {
			    VS(canvas, activeChild);
		    }
		    // The suffix is appended whenever the active MDI child is maximized, whatever its
		    // text.
		    if (activeChild != null && activeChild.WindowState == FormWindowState.Maximized) {
			    text += string.Format(" - [{0}]", activeChild.Text);
		    }
		    if (sizeState == 2) {
			    renderer.QD(canvas, metrics.BF, FK.B, activeState);
			    if (!hostForm.MaximumSize.IsEmpty) {
				    renderer.QD(canvas, metrics.NF, FK.J, activeState);
				    renderer.QD(canvas, metrics.PF, FK.L, activeState);
				    renderer.QD(canvas, metrics.OF, FK.K, activeState);
			    }
		    }
		    else {
			    renderer.QD(canvas, metrics.BF, FK.B, activeState);
			    renderer.QD(canvas, metrics.NF, FK.J, activeState);
			    renderer.QD(canvas, metrics.PF, FK.L, activeState);
			    renderer.QD(canvas, metrics.OF, FK.K, activeState);
		    }
		    renderer.UD(canvas, metrics.BF, metrics.DF, FK.B, text, activeState);
		    if (metrics.VF) {
			    renderer.VD(canvas, metrics.GF, FK.S, !flags[FlagNoClose] ? normal : disabled);
		    }
	    }

	    /// <summary>
	    /// Caption for a minimized MDI child. The caption part is always FK.E and no side pieces
	    /// are drawn.
	    /// </summary>
	    private void PaintMinimizedMdiCaption(QJ canvas, DJ bounds, IntPtr hdc) {
		    renderer.QD(canvas, metrics.BF, FK.E, activeState);
		    renderer.UD(canvas, metrics.BF, metrics.DF, FK.A, caption, activeState);
		    ZK normal = activeState == global::A.WK.A ? global::A.ZK.A : global::A.ZK.E;
		    ZK disabled = activeState == global::A.WK.A ? global::A.ZK.D : global::A.ZK.H;
		    bool canMinimize = frameStyle.S;
		    bool canMaximize = frameStyle.R;
		    if (metrics.VF) {
			    renderer.VD(canvas, metrics.GF, FK.R, !flags[FlagNoClose] ? normal : disabled);
		    }
		    // SK calls this only when frameState.I holds, so on that path the minimize slot is
		    // drawn through WD.
		    if (metrics.TF) {
			    if (!frameState.I) {
				    renderer.VD(canvas, metrics.EF, FK.O, canMinimize ? normal : disabled);
			    }
			    else {
				    renderer.WD(canvas, metrics.EF, canMinimize ? normal : disabled);
			    }
		    }
		    if (metrics.UF) {
			    renderer.VD(canvas, metrics.FF, FK.Q, canMaximize ? normal : disabled);
		    }
		    if (metrics.WF) {
			    renderer.VD(canvas, metrics.HF, FK.W, normal);
		    }
		    if (metrics.XF) {
			    renderer.TD(canvas, metrics.IF, smallIcon, activeState);
		    }
	    }

	    /// <summary>
	    /// Frame without a caption. A border is filled with the active or inactive KB color only
	    /// when the renderer's width exceeds the PI minimum, and the outline is then drawn with SD
	    /// in the style for Z, HB or G.
	    /// </summary>
	    private void PaintBorder(QJ canvas, DJ bounds, IntPtr hdc) {
		    if (metrics.RF || metrics.SF) {
			    Form activeChild = hostForm.IsMdiContainer ? hostForm.ActiveMdiChild : null;
			    VS(canvas, activeChild);
		    }
		    // Z takes precedence over HB, and HB over G, matching the border width choice in
		    // SetBorderOnlyMetrics.
		    if (frameStyle.Z) {
			    if (renderer.FE > PI.EG) {
				    GJ borderColor = activeState == global::A.WK.A ? ((D)renderer).KB(CH.K) : ((D)renderer).KB(CH.L);
				    FillBorder(canvas, bounds, borderColor, renderer.FE);
			    }
			    renderer.SD(canvas, metrics.GD, GH.E);
		    }
		    else if (frameStyle.HB) {
			    if (renderer.GE > PI.DG) {
				    GJ borderColor = activeState == global::A.WK.A ? ((D)renderer).KB(CH.K) : ((D)renderer).KB(CH.L);
				    FillBorder(canvas, bounds, borderColor, renderer.GE);
			    }
			    renderer.SD(canvas, metrics.GD, GH.F);
		    }
		    else if (frameStyle.G) {
			    renderer.SD(canvas, metrics.GD, GH.B);
		    }
		    if (frameStyle.FB) {
			    renderer.SD(canvas, metrics.RE, GH.C);
		    }
	    }

	    /// <summary>
	    /// Paints the menu bar into metrics.CF. When MDI buttons are shown for an active child,
	    /// that child's icon and the three button pieces are drawn. Top-level items are then drawn
	    /// for any form that is not an MDI child.
	    /// </summary>
	    public void VS(QJ canvas, Form activeChild) {
		    renderer.LD(canvas, metrics.CF, global::A.VL.A);
		    bool mdiButtons = HasMdiMenuButtons();
		    if (mdiButtons && activeChild != null) {
			    IntPtr icon = CD.B(activeChild.Handle, 0x7Fu, 0, IntPtr.Zero);
			    if (icon != IntPtr.Zero) {
				    renderer.TD(canvas, metrics.MF, new LN(icon), global::A.WK.A);
			    }
			    renderer.QD(canvas, metrics.JF, FK.P, global::A.WK.A);
			    renderer.QD(canvas, metrics.KF, FK.V, global::A.WK.A);
			    renderer.QD(canvas, metrics.LF, FK.T, global::A.WK.A);
		    }
		    // Format 0x125 plus the 0x100000 bit uses the same rule as MenuItem_DrawItem, so
		    // painted and owner-drawn items look the same.
		    uint format = 0x125u;
		    if (!flags[FlagInMenuLoop] || flags[FlagMouseMenu]) {
			    format |= 0x100000u;
		    }
		    if (!flags[FlagMdiChild]) {
			    Menu menu = GetMainMenu();
			    if (menu != null) {
				    DJ window = global::A.J.V(OJ);
				    WL itemState = activeState == global::A.WK.A ? global::A.WL.A : global::A.WL.D;
				    Menu.MenuItemCollection items = menu.MenuItems;
				    for (int i = 0; i < items.Count; i++) {
					    MenuItem item = items[i];
					    if (item.Visible) {
						    DJ itemBounds;
						    // With MDI buttons the item at index i is read at menu position i + 1;
						    // without them, its bounds come from the item itself.
						    if (!mdiButtons) {
							    itemBounds = GetMenuItemBounds(item, window);
						    }
						    else {
							    itemBounds = GetMenuItemBounds(menu.Handle, (i + 1), window);
						    }
						    // The bounds are shifted by metrics.CF.JB - menuOrigin.O into canvas
						    // coordinates, and disabled items are drawn with WL.D.
						    itemBounds.U(0, metrics.CF.JB - menuOrigin.O);
                            renderer.ND(canvas, MK.C, itemBounds, items[i].Text, format, item.Enabled ? itemState : global::A.WL.D);
					    }
				    }
			    }
		    }
	    }

	    /// <summary>
	    /// Writes a skin-derived back color to the form. The condition groups as (RB &amp;&amp; DM)
	    /// || !TB || !IsSystemColor, so a form whose original color was not a system color is never
	    /// changed. Exceptions are swallowed.
	    /// </summary>
	    private void ApplySkinBackColor() {
		    try {
			    // When this returns early, the form keeps whatever BackColor it has.
			    if (renderer.RB && DM || !renderer.TB || !originalBackColor.IsSystemColor) {
				    return;
			    }
			    TI backColor = new TI(hostForm.BackColor);
			    if (backColor.GB == KnownColor.Control) {
				    hostForm.BackColor = renderer.YB.V();
			    }
			    else if (backColor.FB) {
				    hostForm.BackColor = ((D)renderer).JB(backColor.GB).V();
			    }
			    else {
				    hostForm.BackColor = backColor.V();
			    }
		    }
		    catch (Exception) {
		    }
	    }

	    /// <summary>
	    /// Restores originalBackColor only when renderer.RB is false and the original was a system
	    /// color. Exceptions are swallowed here as well.
	    /// </summary>
	    private void RestoreBackColor() {
		    try {
			    if (renderer.RB || !originalBackColor.IsSystemColor) {
				    return;
			    }
			    hostForm.BackColor = originalBackColor;
		    }
		    catch (Exception) {
		    }
	    }

	    /// <summary>
	    /// Reloads frameState from the window, refreshes menu presence and its height, and queues a
	    /// caption repaint when bits 0x00100000 or 0x00200000 of C changed.
	    /// </summary>
	    private void RefreshState() {
		    YG previousState = frameState;
		    frameState = new YG(OJ);
		    flags[FlagHasMenu] = HasMenuBar();
		    if (flags[FlagHasMenu]) {
			    UpdateMenuBarHeight();
		    }
		    if (!VH.X) {
			    // XOR leaves only the changed bits. Example: previous C 0x00100000 and new C 0
			    // give 0x00100000, which triggers the repaint.
			    int changed = frameState.C ^ previousState.C;
			    if ((changed & (0x00100000 | 0x00200000)) != 0) {
				    RequestCaptionRedraw(true);
			    }
		    }
	    }

	    /// <summary>
	    /// Recomputes menuOrigin, then measures the menu bar through CD.A. The size field must be
	    /// set before the call.
	    /// </summary>
	    private void UpdateMenuBarHeight() {
		    menuOrigin = GetMenuOrigin();
		    CD.SC info;
		    info = new CD.SC();
		    info.A = Marshal.SizeOf(typeof(CD.SC));
		    if (CD.A(OJ, 0xFFFFFFFDu, 0, ref info)) {
			    // A failed call or a zero height keeps the previous menuBarHeight.
			    if (info.gz.D > 0) {
				    menuBarHeight = info.gz.D;
			    }
		    }
	    }

	    /// <summary>
	    /// Glass needs MJ clear, composition enabled, VH.U, a caption, a top-level form without a
	    /// parent, and renderer.NE. Any one failing condition selects the plain window region in
	    /// UpdateRegion.
	    /// </summary>
	    private bool CanUseGlass() {
		    return (!MJ && compositionEnabled && VH.U && frameStyle.H && hostForm.TopLevel && hostForm.Parent == null && renderer.NE);
	    }

	    /// <summary>
	    /// Skipped when VH.Y is set or hostForm is null. Every child control except DataGridView is
	    /// updated, and an exception from one control does not stop the rest.
	    /// </summary>
	    private void UpdateChildControls() {
		    if (!VH.Y && hostForm != null) {
			    for (int i = 0; i < hostForm.Controls.Count; i++) {
				    if (!(hostForm.Controls[i] is DataGridView)) {
					    try {
						    hostForm.Controls[i].Update();
					    }
					    catch {
					    }
				    }
			    }
		    }
	    }

	    /// <summary>
	    /// Posts 0x3903 with WParam 1, handled by OnRedrawCaptionState. LParam 1 asks for
	    /// invalidation as well.
	    /// </summary>
	    private void RequestCaptionRedraw(bool invalidate) {
		    CD.A(OJ, 0x3903u, 1, !invalidate ? IntPtr.Zero : new IntPtr(1));
	    }

	    /// <summary>
	    /// Same as RequestCaptionRedraw with WParam 0, so OnRedrawCaptionState runs TL instead.
	    /// </summary>
	    private void RequestFrameRestore(bool invalidate) {
		    CD.A(OJ, 0x3903u, 0, !invalidate ? IntPtr.Zero : new IntPtr(1));
	    }

	    /// <summary>
	    /// Paints the frame into the window DC. When clip.I holds, as with DJ.K, the whole frame is
	    /// drawn and the four strips copied; otherwise only clip is drawn and copied, with the
	    /// client rectangle excluded.
	    /// </summary>
	    private void PaintFrame(DJ clip) {
		    IntPtr hdc = CD.A(OJ, IntPtr.Zero, 19u);
		    Rectangle rectangle = global::A.DJ.H(metrics.GD);
		    QJ canvas = renderer.IB(rectangle.Size);
		    if (flags[FlagGlass]) {
			    canvas.NB(metrics.GD, metrics.ID, renderer.YD);
		    }
		    // OnNcActivate, OnUpdateUiState and OnEnterMenuLoop pass DJ.K to get the full-frame
		    // branch. PaintMdiButtons passes single button rectangles.
		    if (clip.I) {
                SK(canvas, global::A.DJ.H(rectangle), IntPtr.Zero);
                Margins margins = metrics.ID;
			    // Example for a 200x100 frame with margins Top 30, Left 4, Right 4, Bottom 4: top
			    // (0,0,200,30), left (0,30,4,96), right (196,30,200,96), bottom (0,96,200,100).
			    // The client area is never copied.
			    canvas.XB(hdc, new DJ(rectangle.Left, rectangle.Top, rectangle.Right, rectangle.Top + margins.Top));
			    canvas.XB(hdc, new DJ(rectangle.Left, rectangle.Top + margins.Top, rectangle.Left + margins.Left, rectangle.Bottom - margins.Bottom));
			    canvas.XB(hdc, new DJ(rectangle.Right - margins.Right, rectangle.Top + margins.Top, rectangle.Right, rectangle.Bottom - margins.Bottom));
			    canvas.XB(hdc, new DJ(rectangle.Left, rectangle.Bottom - margins.Bottom, rectangle.Right, rectangle.Bottom));
		    }
		    else {
			    // The clip limits the canvas and metrics.LD is excluded from the DC before
			    // painting, so only the requested piece reaches the window.
			    canvas.BB(clip);
			    CD.J(hdc, metrics.LD.IB, metrics.LD.KB, metrics.LD.LB, metrics.LD.MB);
			    SK(canvas, global::A.DJ.H(rectangle), IntPtr.Zero);
			    canvas.XB(hdc, clip);
			    CD.zi(hdc, IntPtr.Zero);
		    }
		    CD.F(OJ, hdc);
	    }

	    /// <summary>
	    /// Repaints only the caption strip metrics.BF, picking the painter by frameStyle.JB and
	    /// minimized MDI state.
	    /// </summary>
	    private void PaintCaptionBar() {
		    IntPtr hdc = CD.A(OJ, IntPtr.Zero, 19u);
		    QJ canvas = renderer.IB(metrics.GD.SB);
		    if (flags[FlagGlass]) {
			    canvas.NB(metrics.GD, metrics.ID, renderer.YD);
		    }
		    DJ captionBounds = metrics.BF;
		    canvas.BB(captionBounds);
		    if (frameStyle.JB) {
			    PaintToolCaption(canvas, metrics.GD, IntPtr.Zero);
		    }
		    else if (flags[FlagMdiChild] && frameState.I) {
                PaintMinimizedMdiCaption(canvas, metrics.GD, IntPtr.Zero);
		    }
		    else {
			    PaintCaption(canvas, metrics.GD, IntPtr.Zero);
		    }
		    canvas.XB(hdc, captionBounds);
		    // Clearing hotButton makes the next mouse move in ZK repaint whichever button is under
		    // the cursor.
		    hotButton = FK.A;
		    CD.F(OJ, hdc);
	    }

	    /// <summary>
	    /// Repaints the caption buttons with one of them in buttonState. Each button other than the
	    /// named one gets normal or disabled.
	    /// </summary>
	    private void PaintCaptionButton(FK button, ZK buttonState) {
		    IntPtr hdc = CD.A(OJ, IntPtr.Zero, 19u);
		    QJ canvas = renderer.IB(metrics.GD.SB);
		    // The canvas is limited to metrics.DF with 8 pixels cut from its right edge.
		    canvas.CB(new DJ(metrics.DF.IB, metrics.DF.KB, metrics.DF.LB - 8, metrics.DF.MB));
		    // When inactive, the requested state's numeric value is raised by 4, so the inactive
		    // variant is drawn.
		    if (activeState == global::A.WK.B) {
			    buttonState = (ZK)((int)buttonState + 4);
		    }
		    ZK normal = activeState == global::A.WK.A ? global::A.ZK.A : global::A.ZK.E;
		    ZK disabled = activeState == global::A.WK.A ? global::A.ZK.D : global::A.ZK.H;
		    if (flags[FlagGlass]) {
			    canvas.NB(metrics.BF, renderer.YD);
		    }
		    if (frameStyle.JB) {
			    if (frameState.J) {
				    renderer.QD(canvas, metrics.BF, FK.B, activeState);
			    }
			    else {
				    renderer.QD(canvas, metrics.BF, FK.B, activeState);
			    }
			    if (metrics.VF) {
				    renderer.VD(canvas, metrics.GF, FK.S, !flags[FlagNoClose] ? buttonState : disabled);
			    }
			    canvas.XB(hdc, metrics.GF);
		    }
		    else {
			    if (frameState.J) {
				    renderer.QD(canvas, metrics.BF, FK.E, activeState);

			    }
			    else if (frameState.I) {
				    renderer.QD(canvas, metrics.BF, FK.E, activeState);
			    }
			    else {
				    renderer.QD(canvas, metrics.BF, FK.A, activeState);
			    }
			    bool canMinimize = frameStyle.S;
			    bool canMaximize = frameStyle.R;
			    if (metrics.VF) {
				    if (!flags[FlagNoClose]) {
					    renderer.VD(canvas, metrics.GF, FK.R, button == FK.R ? buttonState : normal);
				    }
				    else {
					    renderer.VD(canvas, metrics.GF, FK.R, disabled);
				    }
			    }
			    if (metrics.TF) {
				    ZK pressedState = canMinimize ? buttonState : disabled;
					    if (!frameState.I) {
					    renderer.VD(canvas, metrics.EF, FK.O, button == FK.O ? pressedState : canMinimize ? normal : disabled);
				    }
				    else {
					    renderer.WD(canvas, metrics.EF, button == FK.O ? pressedState : canMinimize ? normal : disabled);
				    }
			    }

			    if (metrics.UF) {
				    ZK pressedState = canMaximize ? buttonState : disabled;
				    if (frameState.J) {
					    renderer.VD(canvas, metrics.FF, FK.U, button == FK.Q ? pressedState : canMaximize ? normal : disabled);
				    }
				    else {
					    renderer.VD(canvas, metrics.FF, FK.Q, button == FK.Q ? pressedState : canMaximize ? normal : disabled);
				    }
			    }
			    if (metrics.WF) {
				    renderer.VD(canvas, metrics.HF, FK.W, button == FK.W ? buttonState : normal);
			    }
			    // For a normal caption only the area from DF.LB - 8 to the caption's right edge is
			    // copied, which covers the buttons. A tool caption copies only the close slot GF.
			    canvas.XB(hdc, new DJ(metrics.DF.LB - 8, metrics.BF.KB, metrics.BF.LB, metrics.BF.MB));
		    }
		    CD.F(OJ, hdc);
	    }

	    /// <summary>
	    /// Repaints only the text area metrics.DF over a fresh caption background. OnSetText and
	    /// OnRedrawCaption use it with VH.X.
	    /// </summary>
	    private void PaintCaptionText(String text) {
		    IntPtr hdc = CD.A(OJ, IntPtr.Zero, 19u);
		    QJ canvas = renderer.IB(metrics.GD.SB);
		    canvas.BB(metrics.DF);
		    if (frameStyle.JB) {
			    renderer.QD(canvas, metrics.BF, FK.B, activeState);
			    renderer.UD(canvas, metrics.BF, metrics.DF, FK.B, text, activeState);
		    }
		    else {
			    if (frameState.J) {
				    renderer.QD(canvas, metrics.BF, FK.E, activeState);
			    }
			    else if (frameState.I) {
				    renderer.QD(canvas, metrics.BF, FK.E, activeState);
			    }
			    else {
				    renderer.QD(canvas, metrics.BF, FK.A, activeState);
			    }
			    renderer.UD(canvas, metrics.BF, metrics.DF, FK.A, text, activeState);
		    }
		    canvas.XB(hdc, metrics.DF);
		    CD.F(OJ, hdc);
	    }

	    /// <summary>
	    /// Paints the whole menu bar through VS and copies only metrics.CF to the window.
	    /// </summary>
	    private void PaintMenuBar() {
		    IntPtr hdc = CD.A(OJ, IntPtr.Zero, 19u);
		    QJ canvas = renderer.IB(metrics.GD.SB);
            Form activeChild = hostForm.IsMdiContainer ? hostForm.ActiveMdiChild : null;
		    VS(canvas, activeChild);
		    canvas.XB(hdc, metrics.CF);
		    CD.F(OJ, hdc);
	    }

	    private void PaintMdiButtons() {
		    MainMenu mainMenu = GetMainMenu();
		    if (mainMenu != null) {
			    DJ window = global::A.J.V(OJ);
			    DJ buttonBounds = mdiButtonBounds[0];
			    if (!buttonBounds.I) {
				    buttonBounds.U(-window.HB, -window.JB);
				    PaintFrame(buttonBounds);
			    }
			    buttonBounds = mdiButtonBounds[1];
			    if (!buttonBounds.I) {
				    buttonBounds.U(-window.HB, -window.JB);
				    PaintFrame(buttonBounds);
			    }
			    buttonBounds = mdiButtonBounds[2];
			    if (!buttonBounds.I) {
				    buttonBounds.U(-window.HB, -window.JB);
				    PaintFrame(buttonBounds);
			    }
		    }
	    }

	    /// <summary>
	    /// Fills a frame of the given width on each edge. When TB or UB is no larger than twice the
	    /// width, the whole bounds are filled. Example: width 4 needs TB and UB above 8.
	    /// </summary>
	    private void FillBorder(QJ canvas, DJ bounds, GJ color, int width) {
		    // The four strips overlap at the corners, and each corner is filled twice with the
		    // same color.
		    if (bounds.TB <= width * 2 || bounds.UB <= width * 2) {
			    canvas.NB(bounds, color);
			    return;
		    }
		    canvas.NB(new DJ(bounds.IB, bounds.KB, bounds.IB + width, bounds.MB), color);
		    canvas.NB(new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB + width), color);
		    canvas.NB(new DJ(bounds.LB - width, bounds.KB, bounds.LB, bounds.MB), color);
		    canvas.NB(new DJ(bounds.IB, bounds.MB - width, bounds.LB, bounds.MB), color);
	    }

	    /// <summary>
	    /// Chooses glass or a plain window region. FlagRegionUpdate is held during the rebuild, so
	    /// an OnNcPaint that arrives meanwhile paints the full frame.
	    /// </summary>
	    private void UpdateRegion(DJ bounds) {
		    if (CanUseGlass()) {
			    flags[FlagGlass] = true;
			    flags[FlagRegionUpdate] = true;
			    UpdateGlassRegion(bounds);
			    flags[FlagRegionUpdate] = false;
		    }
		    else {
			    flags[FlagGlass] = false;
			    flags[FlagRegionUpdate] = true;
			    UpdateWindowRegion(bounds);
			    flags[FlagRegionUpdate] = false;
		    }
	    }

	    /// <summary>
	    /// Without a caption, any region is dropped. Otherwise frameState is reloaded, a region is
	    /// built for the maximized, minimized or normal case, the old handle is freed, and the new
	    /// one is installed through CD.C.
	    /// </summary>
	    private void UpdateWindowRegion(DJ bounds) {
		    if (!frameStyle.H) {
			    if (windowRegion != IntPtr.Zero) {
				    CD.V(windowRegion);
				    windowRegion = IntPtr.Zero;
				    CD.C(OJ, IntPtr.Zero, true);
			    }
		    }
		    else {
			    IntPtr region = IntPtr.Zero;
			    // frameState is re-read here because the size change that triggered the rebuild
			    // may already have changed it.
			    frameState = new YG(OJ);
			    if (frameState.J) {
				    if (hostForm.MaximumSize.IsEmpty) {
					    region = CreateMaximizedRegion();
				    }
				    else if (frameState.I) {
					    region = CreateMinimizedRegion(bounds);
				    }
				    else {
					    region = KT(bounds);
					    UpdateCornerRegions(bounds, region);
				    }
			    }
			    else if (frameState.I) {
				    region = CreateMinimizedRegion(bounds);
			    }
			    else {
				    region = KT(bounds);
				    UpdateCornerRegions(bounds, region);
			    }
			    // Freed before replacement, so at most one region handle is owned at a time.
			    if (windowRegion != IntPtr.Zero) {
				    CD.V(windowRegion);
				    windowRegion = IntPtr.Zero;
			    }
			    windowRegion = region;
			    CD.C(OJ, windowRegion, true);
		    }
	    }

	    /// <summary>
	    /// Glass variant. Transparency is turned on first. A region is built only in some cases,
	    /// but it is installed on the window only for a maximized form without MaximumSize.
	    /// Otherwise the window region is cleared while windowRegion keeps the handle.
	    /// </summary>
	    private void UpdateGlassRegion(DJ bounds) {
		    IntPtr region = IntPtr.Zero;
		    frameState = new YG(OJ);

		    // Transparency is turned on at the start of every glass rebuild, so it is active
		    // before any region is chosen.
		    SetGlassTransparency(true);

		    if (frameState.J) {
			    Size maximumSize = hostForm.MaximumSize;
			    if (maximumSize.IsEmpty) {
				    region = CreateMaximizedRegion();
			    }
			    else if (frameState.L) {
				    region = KT(bounds);
				    UpdateCornerRegions(bounds, region);
			    }
		    }
		    else if (frameState.L) {
			    region = KT(bounds);
			    UpdateCornerRegions(bounds, region);
		    }
		    if (windowRegion != IntPtr.Zero) {
			    CD.V(windowRegion);
			    windowRegion = IntPtr.Zero;
		    }
		    windowRegion = region;
		    // In every other case the window gets a null region.
		    if (frameState.J) {
			    if (hostForm.MaximumSize.IsEmpty) {
				    CD.C(OJ, windowRegion, true);
			    }
			    else {
				    CD.C(OJ, IntPtr.Zero, true);
			    }
		    }
		    else {
			    CD.C(OJ, IntPtr.Zero, true);
		    }
	    }

	    /// <summary>
	    /// Builds the shaped region. It starts as the full bounds, and for each edge the renderer
	    /// reports as shaped (LC), that piece is drawn and its transparent pixels are cut out. The
	    /// caller owns the returned handle.
	    /// </summary>
	    internal IntPtr KT(DJ bounds) {
		    IntPtr region = CD.L(bounds.IB, bounds.KB, bounds.LB, bounds.MB);
		    FK topPart;
		    FK leftPart;
		    FK rightPart;
		    FK bottomPart;
		    if (frameStyle.JB) {
			    topPart = FK.B;
			    leftPart = FK.J;
			    rightPart = FK.K;
			    bottomPart = FK.L;
		    }
		    else {
			    if (frameState.J) {
				    topPart = FK.E;
			    }
			    else if (frameState.I) {
				    topPart = FK.E;
			    }
			    else {
				    topPart = FK.A;
			    }
			    leftPart = FK.G;
			    rightPart = FK.H;
			    bottomPart = FK.I;
		    }
		    QJ canvas = renderer.IB(bounds.SB);
		    // shapedParts counts the edges that were processed.
		    int shapedParts = 0;
		    TI transparentColor = renderer.YD;
		    if (renderer.LC(topPart)) {
			    shapedParts++;
			    renderer.RD(canvas, metrics.BF, topPart, activeState);
			    ExcludeTransparentPixels(canvas, FK.A, region, metrics.BF, transparentColor);
		    }
		    if (renderer.LC(leftPart)) {
			    shapedParts++;
			    renderer.RD(canvas, metrics.NF, leftPart, activeState);
			    ExcludeTransparentPixels(canvas, FK.G, region, metrics.NF, transparentColor);
		    }
		    if (renderer.LC(bottomPart)) {
			    shapedParts++;
			    renderer.RD(canvas, metrics.PF, bottomPart, activeState);
			    ExcludeTransparentPixels(canvas, FK.I, region, metrics.PF, transparentColor);
		    }
		    if (renderer.LC(rightPart)) {
			    shapedParts++;
			    renderer.RD(canvas, metrics.OF, rightPart, activeState);
			    ExcludeTransparentPixels(canvas, FK.H, region, metrics.OF, transparentColor);
		    }
		    // With no shaped edge the region is deleted and zero is returned, which leaves the
		    // window unshaped.
		    if (shapedParts == 0) {
			    CD.V(region);
			    region = IntPtr.Zero;
		    }
		    return (region);
	    }

	    /// <summary>
	    /// The minimized region spans TB in width and the renderer's BE in height, starting at HB
	    /// and JB.
	    /// </summary>
	    private IntPtr CreateMinimizedRegion(DJ bounds) {
		    return (CD.L(bounds.HB, bounds.JB, bounds.TB, renderer.BE));
	    }

	    /// <summary>
	    /// Returns no region for MDI children. On a single monitor the whole window size is used.
	    /// With several monitors the border width is trimmed on each side whose position is not
	    /// negative.
	    /// </summary>
	    private IntPtr CreateMaximizedRegion() {
		    DJ window = global::A.J.V(OJ);
		    // The window bounds are read before this check.
		    if (flags[FlagMdiChild]) {
			    return (IntPtr.Zero);
		    }
		    // With VH.T, VH.X and a sizable frame, the trim grows by MI.U(32) - PI.EG.
		    if (monitorCount > 1) {
			    int horizontal = metrics.OD;
			    int vertical = metrics.OD;
			    if (VH.T && VH.X && frameStyle.Z) {
				    int extra = MI.U(32) - PI.EG;
				    horizontal += extra;
				    vertical += extra;
			    }
			    // Example: OD 4 on a window at (-4,-4) sized 1288x1008 gives (0,0,1284,1004). The
			    // right and bottom edges both subtract the horizontal value.
			    if (window.HB < 0 && window.JB < 0) {
				    return (CD.L(0, 0, window.TB - horizontal, window.UB - horizontal));
			    }
			    if (window.HB < 0 && window.JB > 0) {
				    return (CD.L(0, vertical, window.TB - horizontal, window.UB - horizontal));
			    }
			    if (window.HB > 0 && window.JB < 0) {
				    return (CD.L(horizontal, 0, window.TB, window.UB - horizontal));
			    }
			    return (CD.L(horizontal, vertical, window.TB - horizontal, window.UB - horizontal));
		    }
		    return (CD.L(0, 0, window.TB, window.UB));
	    }

	    /// <summary>
	    /// Reads an item rectangle through CD.A and subtracts the window position (HB, JB) from
	    /// each coordinate.
	    /// </summary>
	    private DJ GetMenuItemBounds(MenuItem item, DJ window) {
		    CD.WB itemRect;
            CD.A(OJ, item.Parent.Handle, item.Index, out itemRect);
		    return (new DJ(itemRect.eq - window.HB, itemRect.er - window.JB, itemRect.es - window.HB, itemRect.et - window.JB));
	    }

	    private DJ GetMenuItemBounds(IntPtr menuHandle, int index, DJ window) {
		    CD.WB itemRect;
		    CD.A(OJ, menuHandle, index, out itemRect);
		    return (new DJ(itemRect.eq - window.HB, itemRect.er - window.JB, itemRect.es - window.HB, itemRect.et - window.JB));
	    }

	    /// <summary>
	    /// Applies frameMargins for the current window state. Normal forms are resized and get a
	    /// new region; maximized forms go through UL, using the MDI bounds for children; minimized
	    /// forms call UL only when frameStyle.I holds.
	    /// </summary>
	    private void ApplyLayout() {
		    frameMargins = GetFrameMargins(frameStyle, true);
		    Size clientSize = hostForm.ClientSize;
		    switch (hostForm.WindowState) {
		    case FormWindowState.Normal:
			    hostForm.SetBounds(0, 0, clientSize.Width + frameMargins.Width, clientSize.Height + frameMargins.Height, BoundsSpecified.Size);
			    UpdateRegion(global::A.J.W(OJ));
			    if (!frameStyle.H && !frameMargins.IsEmpty()) {
				    SL();
			    }
			    if (flags[FlagMdiChild] && hostForm.Parent is MdiClient) {
				    hostForm.Parent.Refresh();
			    }
			    else if (hostForm.IsMdiContainer && !VH.X) {
				    RequestCaptionRedraw(false);
			    }
			    break;
		    case FormWindowState.Maximized:
			    if (flags[FlagMdiChild]) {
				    DJ bounds = GetMdiMaximizedBounds();
				    UL(bounds);
			    }
			    else {
				    UL();
			    }
			    break;
		    case FormWindowState.Minimized:
			    if (frameStyle.I) {
				    UL();
			    }
			    break;
		    }
	    }

	    /// <summary>
	    /// Runs only under VH.T. Sets three window attributes through CD.zk and reads the animation
	    /// setting, then enables overlay GV only when transitions are not disabled, composition is
	    /// on and animation.B is nonzero.
	    /// </summary>
	    private void SetDwmAttributes(bool restoreDefault) {
		    if (VH.T) {
			    // The first attribute gets 2 when restoring and 1 while skinned.
			    int renderingPolicy = restoreDefault ? 2 : 1;
			    CD.zk(OJ, 2u, ref renderingPolicy, 4u);
			    // The second attribute is 0 when restoring or when renderer.OE holds, and is
			    // forced to 1 for a maximized MDI container.
			    int disableTransitions = restoreDefault || renderer.OE ? 0 : 1;
			    if (hostForm.IsMdiContainer && hostForm.WindowState == FormWindowState.Maximized) {
				    disableTransitions = 1;
			    }
			    CD.zk(OJ, 3u, ref disableTransitions, 4u);
			    // The size field is set before the query; the result's B field controls overlay GV
			    // below.
			    CD.ZC animation;
			    animation = new CD.ZC();
			    animation.A = Marshal.SizeOf(typeof(CD.ZC));
			    CD.A(72u, (uint)animation.A, ref animation, 0u);
			    if (VH.U || VH.V) {
				    int value = 1;
				    CD.zk(OJ, 11u, ref value, 4u);
			    }
			    // Any of these conditions turns overlay GV off.
			    if (disableTransitions == 1 || !compositionEnabled || animation.B == 0) {
				    overlay.GV = false;
			    }
			    else {
				    overlay.GV = true;
			    }
		    }
	    }

	    /// <summary>
	    /// Does nothing after disposal or while KJ is set. MDI containers toggle extended-style bit
	    /// 0x00080000 and set the key color and alpha through CD.A. Other forms use
	    /// TransparencyKey, which is cleared when disabling.
	    /// </summary>
	    private void SetGlassTransparency(bool enable) {
		    if (hostForm != null && !KJ) {
			    TI transparentColor = renderer.YD;
			    // FlagSuppressStyle is held for the whole change and cleared in finally, so the
			    // resulting style messages leave frameStyle alone. Exceptions are swallowed.
			    flags[FlagSuppressStyle] = true;
			    try {
				    if (hostForm.IsMdiContainer) {
					    int exStyle = global::A.J.D(OJ, -20);
					    if (enable) {
						    CD.D(OJ, -20, exStyle | 0x00080000);
						    // Alpha is 255 * Opacity cast to a byte. Example: Opacity 0.5 gives
						    // 127.5, truncated to 127. Full opacity uses 255 with mode 1 instead
						    // of 3.
						    if (hostForm.Opacity < 1.0) {
							    CD.A(OJ, transparentColor.Z, (byte)(255.0 * hostForm.Opacity), 3u);
						    }
						    else {
							    CD.A(OJ, transparentColor.Z, (byte)255, 1u);
						    }
					    }
					    else {
						    CD.D(OJ, -20, exStyle & ~0x00080000);
					    }
				    }
				    else if (enable) {
					    // The key is written only when it is empty or different, to avoid
					    // re-assigning an equal value.
					    if (hostForm.TransparencyKey.IsEmpty || hostForm.TransparencyKey != transparentColor.V()) {
						    hostForm.TransparencyKey = transparentColor.V();
					    }
				    }
				    else {
					    hostForm.TransparencyKey = Color.Empty;
				    }
			    }
			    catch (Exception) {
			    }
			    finally {
				    flags[FlagSuppressStyle] = false;
			    }
		    }
	    }

	    /// <summary>
	    /// Builds a WI mask with one bit per shaped edge (top C, left B, bottom E, right D) and
	    /// passes it, the bounds and the region to overlay.AV. The part selection matches KT.
	    /// </summary>
	    private void UpdateCornerRegions(DJ bounds, IntPtr region) {
		    FK topPart;
		    FK leftPart;
		    FK rightPart;
		    FK bottomPart;
		    if (frameStyle.JB) {
			    topPart = FK.B;
			    leftPart = FK.J;
			    rightPart = FK.K;
			    bottomPart = FK.L;
		    }
		    else {
			    if (frameState.J) {
				    topPart = FK.E;
			    }
                else if (frameState.I) {
				    topPart = FK.E;
			    }
			    else {
				    topPart = FK.A;
			    }
			    leftPart = FK.G;
			    rightPart = FK.H;
			    bottomPart = FK.I;
		    }
		    // WI.A is the starting value before the edge bits are added.
		    WI shapedEdges = WI.A;
		    if (renderer.LC(topPart)) {
			    shapedEdges |= WI.C;
		    }
		    if (renderer.LC(leftPart)) {
			    shapedEdges |= WI.B;
		    }
		    if (renderer.LC(bottomPart)) {
			    shapedEdges |= WI.E;
		    }
		    if (renderer.LC(rightPart)) {
			    shapedEdges |= WI.D;
		    }
		    overlay.AV(bounds, region, shapedEdges);
	    }

	    /// <summary>
	    /// Does nothing when GetMainMenu returns null; otherwise it remembers the menu and hooks
	    /// its items.
	    /// </summary>
	    private void HookCurrentMenu() {
		    MainMenu menu = GetMainMenu();
		    if (menu != null) {
			    currentMenu = menu;
			    HookMenuItems(menu);
		    }
	    }

	    /// <summary>
	    /// Makes the menu's top-level items owner-drawn and records the menu. MI.Q(false) and
	    /// MI.Q(true) wrap the changes.
	    /// </summary>
	    private void HookMenuItems(MainMenu menu) {
		    // Removing before adding keeps exactly one Disposed subscription when a menu is hooked
		    // again.
		    menu.Disposed -= new EventHandler(Menu_Disposed);
		    menu.Disposed += new EventHandler(Menu_Disposed);
		    if (hookedMenus == null) {
			    hookedMenus = new Hashtable();
		    }
		    hookedMenus[menu] = menu;
		    MI.Q(false);
		    bool changed = false;
		    Menu.MenuItemCollection menuItemCollection = menu.MenuItems;
		    for (int i = 0; i < menuItemCollection.Count; i++) {
			    MenuItem menuItem = menuItemCollection[i];
			    // Items that are already owner-drawn are left alone, so a second hook adds no
			    // handlers.
			    if (!menuItem.OwnerDraw) {
				    menuItem.DrawItem -= drawItemHandler;
				    menuItem.MeasureItem -= measureItemHandler;
				    menuItem.DrawItem += drawItemHandler;
				    menuItem.MeasureItem += measureItemHandler;
				    menuItem.OwnerDraw = true;
				    changed = true;
			    }
		    }
		    MI.Q(true);
		    // The menu bar is refreshed only when at least one item changed.
		    if (changed) {
			    RefreshMenuBar(null);
		    }
	    }

	    /// <summary>
	    /// Removes the handlers from every top-level item. Owner drawing is turned off and the bar
	    /// refreshed only when restoreDrawing is true. Requires hookedMenus to be non-null.
	    /// </summary>
	    private void UnhookMenuItems(MainMenu menu, bool restoreDrawing) {
		    menu.Disposed -= new EventHandler(Menu_Disposed);
		    hookedMenus.Remove(menu);
		    MI.Q(false);
		    Menu.MenuItemCollection menuItemCollection = menu.MenuItems;
		    for (int i = 0; i < menuItemCollection.Count; i++) {
			    MenuItem menuItem = menuItemCollection[i];
			    menuItem.DrawItem -= drawItemHandler;
			    menuItem.MeasureItem -= measureItemHandler;
			    if (restoreDrawing) {
				    menuItem.OwnerDraw = false;
			    }
		    }
		    MI.Q(true);
		    if (restoreDrawing) {
			    RefreshMenuBar(menu);
		    }
	    }

	    /// <summary>
	    /// Unhooks each MDI child's menu and the form's own menu, refreshes the current bar, then
	    /// clears and drops hookedMenus. Callers check it is non-null first.
	    /// </summary>
	    private void UnhookAllMenus(bool restoreDrawing) {
		    if (hostForm.IsMdiContainer) {
			    Form[] children = hostForm.MdiChildren;
			    for (int i = 0; i < children.Length; i++) {
				    Form child = children[i];
				    if (child.Menu != null) {
					    UnhookMenuItems(child.Menu, restoreDrawing);
				    }
			    }
		    }
		    if (hostForm.Menu != null) {
			    UnhookMenuItems(hostForm.Menu, restoreDrawing);
		    }
		    if (restoreDrawing) {
			    RefreshMenuBar(null);
		    }
		    hookedMenus.Clear();
		    hookedMenus = null;
	    }

	    /// <summary>
	    /// Forces the bar to update by adding and removing an empty item. FlagUpdatingMenu is held
	    /// meanwhile so OnMenuChanged does not re-hook. A null argument means the current main
	    /// menu.
	    /// </summary>
	    private void RefreshMenuBar(MainMenu menu) {
		    if (menu == null) {
			    menu = GetMainMenu();
		    }
		    if (menu != null) {
			    flags[FlagUpdatingMenu] = true;
			    // The placeholder is disposed after removal, so it does not outlive the refresh.
			    MenuItem placeholder = new MenuItem("");
			    menu.MenuItems.Add(placeholder);
			    menu.MenuItems.Remove(placeholder);
			    placeholder.Dispose();
			    flags[FlagUpdatingMenu] = false;
		    }
	    }

	    /// <summary>
	    /// Decides visibility once. If the system always underlines access keys, both hide flags
	    /// are cleared. Otherwise 0x127 is sent to the window returned by CD.E(OJ, 2u). Later calls
	    /// read FlagHideAccelerators.
	    /// </summary>
	    private bool AreAcceleratorsVisible() {
		    if (!flags[FlagUiStateQueried]) {
			    if (SystemInformation.MenuAccessKeysUnderlined) {
				    flags[FlagHideAccelerators] = false;
				    flags[FlagHideFocus] = false;
				    flags[FlagUiStateQueried] = true;
				    return (true);
			    }
			    IntPtr root = CD.E(OJ, 2u);
			    flags[FlagUiStateQueried] = true;
			    CD.za(root, 0x127u, global::A.J.I(1, 3), IntPtr.Zero);
		    }
		    return (!flags[FlagHideAccelerators]);
	    }

	    /// <summary>
	    /// A menu bar exists only when MJ is clear and the form is not an MDI child, and the form
	    /// either has its own Menu or is an MDI container whose active child has a merged menu.
	    /// </summary>
	    private bool HasMenuBar() {
		    if (MJ) {
			    return (false);
		    }
		    if (flags[FlagMdiChild]) {
			    return (false);
		    }
		    if (hostForm.Menu != null) {
			    return (true);
		    }
		    return (hostForm.IsMdiContainer && hostForm.ActiveMdiChild != null && hostForm.ActiveMdiChild.MergedMenu != null);
	    }

	    /// <summary>
	    /// MDI buttons appear only on an MDI container whose first child with a handle has style
	    /// bit 0x01000000. When a MainMenuStrip exists, they appear only if it is hidden; otherwise
	    /// renderer.ZD decides.
	    /// </summary>
	    private bool HasMdiMenuButtons() {
		    if (MJ) {
			    return (false);
		    }
		    if (hostForm.IsMdiContainer) {
			    Form maximizedChild = null;
			    for (int i = 0; i < hostForm.MdiChildren.Length; i++) {
				    // The style is read with J.D at index -16; children without a handle are
				    // skipped.
				    if (hostForm.MdiChildren[i].IsHandleCreated && (global::A.J.D(hostForm.MdiChildren[i].Handle, -16) & 0x01000000) != 0) {
					    maximizedChild = hostForm.MdiChildren[i];
					    break;
				    }
			    }
			    if (maximizedChild != null) {
				    // A sole child that is being disposed does not count.
				    if (hostForm.MdiChildren.Length == 1 && maximizedChild.Disposing) {
					    return (false);
				    }
				    if (hostForm.MainMenuStrip != null) {
					    return (!hostForm.MainMenuStrip.Visible);
				    }
				    return (renderer.ZD);
			    }
		    }
		    return (false);
	    }

	    /// <summary>
	    /// Cuts key-colored pixels from one edge of region. Canvas memory at KC is read as rows of
	    /// DC.Width 32-bit pixels, and only the low 24 bits are compared with the key. The result
	    /// is always true.
	    /// </summary>
	    private bool ExcludeTransparentPixels(QJ canvas, FK edge, IntPtr region, DJ bounds, TI transparentColor) {
		    IntPtr line = CD.L(0, 0, 0, 0);
		    int left = bounds.IB;
	        int right = bounds.LB;
	        int top = bounds.KB;
		    int bottom = bounds.MB;
		    // 16777215 is 0xFFFFFF, so the alpha byte is ignored in both the key and the pixels.
		    int key = transparentColor.Z & 16777215;
		    bool found = false;
		    int stride = canvas.DC.Width;
		    switch (edge) {
		    case FK.A: {
				    int[] row = new int[stride + 1];
				    // Top edge: rows are scanned downward from the bounds' top, and each run of
				    // key pixels is removed as a one-pixel-high rectangle. Example: key pixels 0
				    // to 2 on row y remove (0,y,3,y+1). The scan stops at the first row without a
				    // run.
				    long address = canvas.KC.ToInt64() + top * stride * 4;
				    for (int y = top; y < bottom; y++) {
					    found = false;
					    IntPtr rowPointer = new IntPtr(address);
					    Marshal.Copy(rowPointer, row, 0, stride);
					    for (int x = left; x < right; x++) {
						    int end;
						    // The inner loop extends end while the pixel matches, and x then jumps
						    // past the run.
						    for (end = x; (row[end] & 16777215) == key && end < right; end++) {
						    }
						    if (end != x) {
							    CD.S(line, x, y, end, y + 1);
							    CD.K(region, region, line, 4);
							    x = end;
							    found = true;
						    }
					    }
					    address += (long)(stride * 4);
					    // Stopping at the first clean row keeps the scan to the shaped edge and
					    // does not walk the whole part.
					    if (!found) {
						    break;
					    }
				    }
				    break;
			    }
		    // Bottom edge: same as the top case, with rows scanned upward from bottom - 1.
		    case FK.I: {
				    int[] row = new int[stride + 1];
				    long address = canvas.KC.ToInt64() + (bottom - 1) * stride * 4;
				    for (int y = bottom - 1; y >= top; y--) {
					    found = false;
					    IntPtr rowPointer = new IntPtr(address);
					    Marshal.Copy(rowPointer, row, 0, stride);
					    for (int x = left; x < right; x++) {
						    int end;
						    for (end = x; (row[end] & 16777215) == key && end < right; end++) {
						    }
						    if (end != x) {
							    CD.S(line, x, y, end, y + 1);
							    CD.K(region, region, line, 4);
							    x = end;
							    found = true;
						    }
					    }
					    address -= (long)(stride * 4);
					    if (!found) {
						    break;
					    }
				    }
				    break;
			    }
		    // Left edge: columns are scanned left to right, vertical runs are removed as
		    // one-pixel-wide rectangles, and the scan stops at the first column without a run.
		    case FK.G:
			    for (int x = left; x < right; x++) {
				    long address = canvas.KC.ToInt64() + top * stride * 4;
				    found = false;
				    for (int y = top; y < bottom; y++) {
					    int end;
					    for (end = y; (Marshal.ReadInt32(new IntPtr(address + x * 4)) & 16777215) == key && end < bottom; end++) {
						    address += (long)(stride * 4);
					    }
					    if (end != y) {
						    CD.S(line, x, y, x + 1, end);
						    CD.K(region, region, line, 4);
						    y = end;
						    found = true;
					    }
					    address += (long)(stride * 4);
				    }
				    if (!found) {
					    break;
				    }
			    }
			    break;
		    // Right edge: the same as the left case with columns scanned from right - 1 leftward.
		    // Any edge value other than these four removes nothing.
		    case FK.H:
			    for (int x = right - 1; x >= left; x--) {
				    long address = canvas.KC.ToInt64() + top * stride * 4;
				    found = false;
				    for (int y = top; y < bottom; y++) {
					    int end;
					    for (end = y; (Marshal.ReadInt32(new IntPtr(address + x * 4)) & 16777215) == key && end < bottom; end++) {
						    address += (long)(stride * 4);
					    }
					    if (end != y) {
						    CD.S(line, x, y, x + 1, end);
						    CD.K(region, region, line, 4);
						    y = end;
						    found = true;
					    }
					    address += (long)(stride * 4);
				    }
				    if (!found) {
					    break;
				    }
			    }
			    break;
		    }
		    CD.V(line);
		    // The scratch line region is freed before returning.
		    return (true);
	    }

	    /// <summary>
	    /// The first MdiClient found among the parent's controls is cached in mdiClient. Once
	    /// cached, it is returned without looking at parent again.
	    /// </summary>
	    private MdiClient FindMdiClient(Control parent) {
		    if (mdiClient == null) {
			    Control.ControlCollection controlCollection = parent.Controls;
			    for (int i = 0; i < controlCollection.Count; i++) {
				    if (controlCollection[i] is MdiClient) {
					    mdiClient = (MdiClient)controlCollection[i];
					    break;
				    }
			    }
		    }
		    return (mdiClient);
	    }

	    /// <summary>
	    /// Returns no menu when MJ is set. An MDI container uses its active child's merged menu, or
	    /// its own Menu when no child is active. A plain form uses its own Menu, and an MDI child
	    /// always gets null.
	    /// </summary>
	    private MainMenu GetMainMenu() {
		    if (MJ) {
			    return (null);
		    }
		    if (hostForm.IsMdiContainer) {
			    if (hostForm.ActiveMdiChild != null) {
				    return (hostForm.ActiveMdiChild.MergedMenu);
			    }
			    return (hostForm.Menu);
		    }
		    if (!flags[FlagMdiChild]) {
			    return (hostForm.Menu);
		    }
		    return (null);
	    }

	    /// <summary>
	    /// Exposes the current region handle. It stays owned by this class and may be freed by any
	    /// later rebuild or by disposal.
	    /// </summary>
	    public IntPtr CU {
		    get {
			    return (windowRegion);
		    }
	    }

	    public Margins DU {
		    get {
			    return (frameMargins);
		    }
	    }

	    /// <summary>
	    /// Enables or disables caption buttons. VK and BL read the flag on each mouse event, so a
	    /// change takes effect on the next event.
	    /// </summary>
	    public bool EU {
		    get {
			    return (flags[FlagButtonsEnabled]);
		    }
		    set {
			    flags[FlagButtonsEnabled] = value;
		    }
	    }

	    /// <summary>
	    /// Always true for this frame.
	    /// </summary>
	    protected override bool IL {
		    get {
			    return (true);
		    }
	    }

    }
}
