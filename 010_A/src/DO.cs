/*
 * Holds one instance's fonts, size metrics and colour tables. The constructor seeds a 31-slot TI
 * table from EH.C and reads every named colour field out of it. It also builds five SI entries
 * from five of those colours. Each colour setter stores its value, using an EH default when
 * value.X holds, then writes it back into the table through SetColor; five setters also update the
 * SI entries through SetDrawerColor. XC makes GJ objects for table slots only on request, and
 * Dispose releases everything and nulls the arrays.
 */
using System;
using TelsaNex.Drawing;
namespace A
{
    /// <summary>
    /// 與 Windows 相关的全局信息
    /// <para>【Windows Global Metrics】</para>
    /// </summary>
    internal sealed class DO : IDisposable
    {
        /// <summary>
        /// Starting values for the size metrics, assigned in the constructor; OF through UF expose
        /// seven of them statically, so callers can read a default without an instance.
        /// </summary>
        private const int DefaultSplitterRange = 19;
        private const int DefaultTextAreaHeight = 16;
        private const int DefaultCheckBoxSize = 19;
        private const int DefaultToolCaptionHeight = 3;
        private const int DefaultScrollWidth = 4;
        private const int DefaultPanelHeight = 13;
        private const int DefaultComboHeight = 16;
        private const int DefaultComboWidth = 16;
        private const int DefaultRadioWidth = 2;

        /// <summary>
        /// Colour table with 31 slots indexed by (int)CH, first filled from EH.C. WC reads it and
        /// SetColor writes it, and the setters keep each named colour field equal to its slot.
        /// </summary>
        private TI[] colors;
        /// <summary>
        /// One GJ per colour slot, with the same indexing as colors. A slot stays null until XC
        /// asks for it, and SetColor rebuilds only slots that are already non-null.
        /// </summary>
        private GJ[] brushes;
        /// <summary>
        /// Five-slot table indexed by (int)XL. The constructor fills it with menuBack,
        /// buttonUpBack, controlFore, statusBack and buttonFore in that order, and the setters QE,
        /// XE, VE, RE and WE update it through XL.A to XL.E in the same order.
        /// </summary>
        private TI[] drawerColors;
        /// <summary>
        /// One SI per drawerColors slot, built in the constructor from the same five colours.
        /// SetDrawerColor disposes and replaces an entry whenever its colour is set, so an SI taken
        /// earlier from AD can end up disposed.
        /// </summary>
        private SI[] drawers;
        /// <summary>
        /// Owned GJ for menuBack, rebuilt by the QE setter and returned by CD.
        /// </summary>
        private GJ menuBrush;
        /// <summary>
        /// Owned GJ for workBorderTint, rebuilt by the GE setter and returned by DD.
        /// </summary>
        private GJ workBorderTintBrush;
        /// <summary>
        /// Set by VC the first time it releases resources, so that later calls do nothing.
        /// </summary>
        private bool disposed;

        /// <summary>
        /// Fonts owned by this instance: each setter disposes the previous object and VC disposes
        /// whatever is left. messageFont and buttonFont are not created in the constructor, so ID
        /// and JD return null until they are assigned.
        /// </summary>
        private FJ captionFont;
        private FJ smallCaptionFont;
        private FJ menuFont;
        private FJ statusFont;
        private FJ messageFont;
        private FJ buttonFont;

        private bool enabled;
        /// <summary>
        /// captionHeight and hScrollHeight get no value in the constructor and start at 0; the
        /// other int metrics here start from the Default* constants.
        /// </summary>
        private int captionHeight;
        private int splitterDragRange;
        private int splitterRange;
        private int toolCaptionHeight;
        private int vScrollWidth;
        private int hScrollHeight;
        private int readOnlyTextHeight;
        private int editTextHeight;
        private int checkBoxWidth;
        private int checkBoxHeight;
        private int comboHeight;
        private int comboWidth;
        private int panelHeight;
        private int radioWidth;
        /// <summary>
        /// Both strings start null and are set independently through ZD and AE; nothing here
        /// derives one from the other.
        /// </summary>
        private string skinFileName;
        private string skinFileNameOnly;

        /// <summary>
        /// Named copies of table entries, seeded from colors slots in the constructor. Each setter
        /// writes its field and its CH slot together; writing a field directly would leave WC, XC
        /// and any cached GJ out of step with it.
        /// </summary>
        private TI ctrlBorder;
        private TI ctrlBorderTint;
        private TI ctrlBorderShade;
        private TI ctrlBorderShadow;
        private TI workBorder;
        private TI workBorderTint;
        private TI workBorderShade;
        private TI workBorderShadow;
        private TI captionBack;
        private TI captionFore;
        private TI captionForeShadow;
        private TI smallCaptionFore;
        private TI smallCaptionShadow;
        private TI captionGradFrom;
        private TI captionGradTo;
        private TI menuBack;
        private TI statusBack;
        private TI messageBack;
        private TI messageFore;
        private TI workspace;
        private TI controlFore;
        private TI buttonFore;
        private TI buttonUpBack;
        private TI buttonHotBack;
        private TI buttonDownBack;
        private TI buttonDisabledBack;
        private TI controlBack;
        private TI scrollRed;
        private TI scrollGreen;
        private TI scrollBlue;
        private TI highlightBack;
        /// <summary>
        /// iconGlow, menuLight and defaultBack have no slot in colors, so WC and XC never return
        /// them; iconGlow keeps its default TI value until HF is assigned.
        /// </summary>
        private TI iconGlow;
        private TI menuLight;
        private TI defaultBack;

        // public
        #region public

        #region 屬性【Properties...】
        public SI[] AD { get { return drawers;} }
        /// <summary>
        /// BD and AD hand out the live arrays, not copies, so a slot written through them bypasses
        /// SetDrawerColor and the matching SI is not rebuilt.
        /// </summary>
        public TI[] BD { get { return drawerColors;} }

        ///<summary>
        /// 屬性：選單底色的畫筆。
        ///</summary>
        public GJ CD { get { return menuBrush;} }

        ///<summary>
        /// 屬性：控制项向內画的立体边框颜色B 的畫筆。
        ///</summary>
        public GJ DD { get { return workBorderTintBrush;} }

        /// <summary>
        /// 屬性：顯示於標題列的字型資訊
        /// </summary>
        public FJ ED
        {
            get
            {
                return this.captionFont;
            }

            // Disposes the font held now before storing the new one, so value passes into this
            // instance's ownership and the object returned by an earlier ED read is no longer
            // usable; FD, GD, HD, ID and JD follow the same pattern.
            set
            {
                if (captionFont != null)
                    captionFont.Dispose();
                captionFont = value;
            }
        }

        /// <summary>
        /// 屬性：顯示小型標題列的字型資訊
        /// </summary>
        public FJ FD
        {
            get
            {
                return this.smallCaptionFont;
            }
            set
            {
                if (smallCaptionFont != null)
                    smallCaptionFont.Dispose();
                smallCaptionFont = value;
            }
        }

        /// <summary>
        /// 屬性：功能表的字型資訊
        /// </summary>
        public FJ GD
        {
            get
            {
                return this.menuFont;
            }
            set
            {
                if (menuFont != null)
                    menuFont.Dispose();
                menuFont = value;
            }
        }

        /// <summary>
        /// 屬性：狀態列的字型資訊
        /// </summary>
        public FJ HD
        {
            get
            {
                return this.statusFont;
            }
            set
            {
                if (statusFont != null)
                    statusFont.Dispose();
                statusFont = value;
            }
        }

        /// <summary>
        /// 屬性：訊息框的字型資訊
        /// </summary>
        public FJ ID
        {
            get
            {
                return this.messageFont;
            }
            set
            {
                if (messageFont != null)
                    messageFont.Dispose();
                messageFont = value;
            }
        }

        /// <summary>
        /// 屬性：按鈕的字型資訊
        /// </summary>
        public FJ JD
        {
            get
            {
                return this.buttonFont;
            }
            set
            {
                if (buttonFont != null)
                    buttonFont.Dispose();
                buttonFont = value;
            }
        }

        public bool KD { get { return enabled; } set { enabled = value; } }

        /// <summary>
        /// 取得或設定 實際垂直接縫可拉動的範圍
        /// </summary>
        public int LD {
            // Starts at DefaultSplitterRange, like MD, but the two are stored separately and
            // neither setter changes the other.
            get { return splitterDragRange; }
            set { splitterDragRange = value; }
        }

        /// <summary>
        /// 取得或設定 垂直接縫可拉動的範圍
        /// </summary>
        public int MD {
            get { return splitterRange; }
            set { splitterRange = value; }
        }

        /// <summary>
        /// 取得或設定 標題列高度
        /// </summary>
        public int ND {
            get { return captionHeight; }
            set { captionHeight = value; }
        }

        /// <summary>
        /// 取得或設定 工具標題列高度
        /// </summary>
        public int OD {
            get { return toolCaptionHeight; }
            set { toolCaptionHeight = value; }
        }

        /// <summary>
        /// 取得或設定 垂直捲軸寬度
        /// </summary>
        public int PD {
            get { return vScrollWidth; }
            set { vScrollWidth = value; }
        }

        /// <summary>
        /// 取得或設定 水平捲軸高度
        /// </summary>
        public int QD {
            get { return hScrollHeight; }
            set { hScrollHeight = value; }
        }

        /// <summary>
        /// 取得或設定 唯讀文字區的垂直大小
        /// </summary>
        public int RD {
            get { return readOnlyTextHeight; }
            set { readOnlyTextHeight = value; }
        }

        /// <summary>
        /// 取得或設定 可輸入文字區的垂直大小
        /// </summary>
        public int SD {
            get { return editTextHeight; }
            set { editTextHeight = value; }
        }

        /// <summary>
        /// checkbox 和 radiobox 的宽度
        /// </summary>
        public int TD {
            get { return checkBoxWidth; }
            set { checkBoxWidth = value; }
        }

        /// <summary>
        /// checkbox 和 radiobox 的高度
        /// </summary>
        public int UD {
            get { return checkBoxHeight; }
            set { checkBoxHeight = value; }
        }

        /// <summary>
        /// 取得或設定 combobox 動作區域的高度
        /// </summary>
        public int VD {
            get { return comboHeight; }
            set { comboHeight = value; }
        }

        /// <summary>
        /// 取得或設定 combobox 動作區域的寬度
        /// </summary>
        public int WD {
            get { return comboWidth; }
            set { comboWidth = value; }
        }

        /// <summary>
        /// 取得或設定 一般面板的高度
        /// </summary>
        public int XD {
            get { return panelHeight; }
            set { panelHeight = value; }
        }

        /// <summary>
        /// 取得或設定 單選方框可接收滑鼠消息的寬度
        /// </summary>
        public int YD {
            get { return radioWidth; }
            set { radioWidth = value; }
        }

        /// <summary>
        /// 取得或設定 皮膚路徑
        /// </summary>
        public string ZD {
            get { return skinFileName; }
            set { skinFileName = value; }
        }

        /// <summary>
        /// 取得或設定 皮膚檔名，不包括路徑
        /// </summary>
        public string AE {
            get { return skinFileNameOnly; }
            set { skinFileNameOnly = value; }
        }

        /// <summary>
        /// 取得或設定 控制項外框線顏色A
        /// </summary>
        public TI BE {
            get { return ctrlBorder; }
            set {
                // When value.X holds, the setter stores the matching EH default (EH.D here)
                // instead of value. Every colour setter from BE to FF follows this pattern, each
                // with its own EH member, and then mirrors the stored result into the table with
                // SetColor.
                ctrlBorder = value.X ? EH.D : value;
                // After this, WC(CH.A) returns the same value as BE, and a GJ already cached by
                // XC(CH.A) is replaced.
                SetColor(CH.A, ctrlBorder);
            }
        }

        /// <summary>
        /// 取得或設定 控制項外框線顏色B
        /// </summary>
        public TI CE {
            get { return ctrlBorderTint; }
            set {
                ctrlBorderTint = value.X ? EH.E : value;
                SetColor(CH.B, ctrlBorderTint);
            }
        }

        /// <summary>
        /// 取得或設定 控制項外框線顏色C
        /// </summary>
        public TI DE {
            get { return ctrlBorderShade; }
            set {
                ctrlBorderShade = value.X ? EH.F : value;
                SetColor(CH.C, ctrlBorderShade);
            }
        }

        /// <summary>
        /// 取得或設定 控制項外框線顏色D
        /// </summary>
        public TI EE {
            get { return ctrlBorderShadow; }
            set {
                ctrlBorderShadow = value.X ? EH.G : value;
                SetColor(CH.D, ctrlBorderShadow);
            }
        }

        /// <summary>
        /// 取得或設定 控制項內框線顏色A
        /// </summary>
        public TI FE {
            get { return workBorder; }
            set {
                workBorder = value.X ? EH.H : value;
                SetColor(CH.E, workBorder);
            }
        }
        /// <summary>
        /// 取得或設定 控制項內框線顏色B
        /// </summary>
        public TI GE {
            get { return workBorderTint; }
            set {
                workBorderTint = value.X ? EH.I : value;
                // Unlike the lazy rule in SetColor, workBorderTintBrush is always rebuilt here and
                // the old instance disposed, so a GJ read from DD before this set must not be used
                // afterwards.
                if (workBorderTintBrush != null) workBorderTintBrush.Dispose();
                workBorderTintBrush = new GJ(workBorderTint);
                SetColor(CH.F, workBorderTint);
            }
        }

        /// <summary>
        /// 取得或設定 控制項內框線顏色C
        /// </summary>
        public TI HE {
            get { return workBorderShade; }
            set {
                workBorderShade = value.X ? EH.J : value;
                SetColor(CH.G, workBorderShade);
            }
        }

        /// <summary>
        /// 取得或設定 控制項內框線顏色D
        /// </summary>
        public TI IE {
            get { return workBorderShadow; }
            set {
                workBorderShadow = value.X ? EH.K : value;
                SetColor(CH.H, workBorderShadow);
            }
        }

        /// <summary>
        /// 取得或設定 標題列的底色
        /// </summary>
        public TI JE {
            get { return captionBack; }
            set {
                captionBack = value.X ? EH.L : value;
                SetColor(CH.I, captionBack);
            }
        }

        /// <summary>
        /// 取得或設定 標題列文字顏色
        /// </summary>
        public TI KE {
            get { return captionFore; }
            set {
                captionFore = value.X ? EH.M : value;
                SetColor(CH.J, captionFore);
            }
        }

        /// <summary>
        /// 取得或設定 標題列陰影文字顏色
        /// </summary>
        public TI LE {
            get { return captionForeShadow; }
            set {
                captionForeShadow = value.X ? EH.N : value;
                SetColor(CH.K, captionForeShadow);
            }
        }

        /// <summary>
        /// 取得或設定 工具標題列文字顏色
        /// </summary>
        public TI ME {
            get { return smallCaptionFore; }
            set {
                smallCaptionFore = value.X ? EH.O : value;
                SetColor(CH.L, smallCaptionFore);
            }
        }

        /// <summary>
        /// 取得或設定 工具標題列陰影文字顏色
        /// </summary>
        public TI NE {
            get { return smallCaptionShadow; }
            set {
                // IF reads smallCaptionShadow on every access, so the value chosen here, including
                // the EH.P fallback, also decides what IF returns.
                smallCaptionShadow = value.X ? EH.P : value;
                SetColor(CH.M, smallCaptionShadow);
            }
        }

        /// <summary>
        /// 取得或設定 目前啟動窗格
        /// </summary>
        public TI OE {
            get { return captionGradFrom; }
            set {
                captionGradFrom = value.X ? EH.Q : value;
                SetColor(CH.N, captionGradFrom);
            }
        }

        /// <summary>
        /// 取得或設定 目前不在啟動窗格
        /// </summary>
        public TI PE {
            get { return captionGradTo; }
            set {
                captionGradTo = value.X ? EH.R : value;
                SetColor(CH.O, captionGradTo);
            }
        }

        /// <summary>
        /// 取得或設定 選單的底色
        /// </summary>
        public TI QE {
            get { return menuBack; }
            set {
                menuBack = value.X ? EH.S : value;
                // menuBrush is rebuilt on every set and the previous one disposed, so a GJ read
                // earlier from CD must not be kept.
                if (menuBrush != null) menuBrush.Dispose();
                menuBrush = new GJ(menuBack);
                // menuLight is derived here and in the constructor: it is 20% lighter than the menu colour, and IF
                // uses it as a fallback. It is never recomputed from any other setter.
                menuLight = new TI(System.Windows.Forms.ControlPaint.Light(menuBack.V(), 0.2f));
                // The drawer entries are always created, so this call disposes and rebuilds the SI
                // for the menu colour each time QE is set, before table slot CH.P is updated.
                SetDrawerColor(XL.A, menuBack);
                SetColor(CH.P, menuBack);
            }
        }

        /// <summary>
        /// 取得或設定 狀態列的底色
        /// </summary>
        public TI RE {
            get { return statusBack; }
            set {
                statusBack = value.X ? EH.T : value;
                // The status colour is mirrored into both tables: drawer slot XL.D, with its SI
                // rebuilt, and table slot CH.Q.
                SetDrawerColor(XL.D, statusBack);
                SetColor(CH.Q, statusBack);
            }
        }

        /// <summary>
        /// 取得或設定 訊息框的底色
        /// </summary>
        public TI SE {
            get { return messageBack; }
            set {
                messageBack = value.X ? EH.U : value;
                SetColor(CH.R, messageBack);
            }
        }

        /// <summary>
        /// 取得或設定 訊息框文字的顏色
        /// </summary>
        public TI TE {
            get { return messageFore; }
            set {
                messageFore = value.X ? EH.V : value;
                SetColor(CH.S, messageFore);
            }
        }

        /// <summary>
        /// 取得或設定 工作區的顏色
        /// </summary>
        public TI UE {
            get { return workspace; }
            set {
                workspace = value.X ? EH.W : value;
                SetColor(CH.T, workspace);
            }
        }

        /// <summary>
        /// 取得或設定 一般控制項文字顏色
        /// </summary>
        public TI VE {
            get { return controlFore; }
            set {
                controlFore = value.X ? EH.X : value;
                SetDrawerColor(XL.C, controlFore);
                SetColor(CH.U, controlFore);
            }
        }

        /// <summary>
        /// 取得或設定 按鈕文字顏色
        /// </summary>
        public TI WE {
            get { return buttonFore; }
            set {
                buttonFore = value.X ? EH.Y : value;
                SetDrawerColor(XL.E, buttonFore);
                SetColor(CH.V, buttonFore);
            }
        }

        /// <summary>
        /// 取得或設定 按鈕，一般狀態底色
        /// </summary>
        public TI XE {
            get { return buttonUpBack; }
            set {
                buttonUpBack = value.X ? EH.Z : value;
                SetDrawerColor(XL.B, buttonUpBack);
                SetColor(CH.W, buttonUpBack);
            }
        }

        /// <summary>
        /// 取得或設定 按鈕，指到按鈕所在底色
        /// </summary>
        public TI YE {
            get { return buttonHotBack; }
            set {
                buttonHotBack = value.X ? EH.AB : value;
                SetColor(CH.X, buttonHotBack);
            }
        }

        /// <summary>
        /// 取得或設定 按鈕，按下底色
        /// </summary>
        public TI ZE {
            get { return buttonDownBack; }
            set {
                buttonDownBack = value.X ? EH.BB : value;
                SetColor(CH.Y, buttonDownBack);
            }
        }

        /// <summary>
        /// 取得或設定 按鈕，禁用時底色
        /// </summary>
        public TI AF {
            get { return buttonDisabledBack; }
            set {
                buttonDisabledBack = value.X ? EH.CB : value;
                SetColor(CH.Z, buttonDisabledBack);
            }
        }

        /// <summary>
        /// 取得或設定 內縮控制項底色
        /// </summary>
        public TI BF {
            get { return controlBack; }
            set {
                controlBack = value.X ? EH.DB : value;
                SetColor(CH.AB, controlBack);
            }
        }

        /// <summary>
        /// 取得或設定 鏡像捲動區紅色成份
        /// </summary>
        public TI CF {
            get { return scrollRed; }
            set {
                scrollRed = value.X ? EH.EB : value;
                SetColor(CH.BB, scrollRed);
            }
        }

        /// <summary>
        /// 取得或設定 鏡像捲動區綠色成份
        /// </summary>
        public TI DF {
            get { return scrollGreen; }
            set {
                scrollGreen = value.X ? EH.FB : value;
                SetColor(CH.CB, scrollGreen);
            }
        }

        /// <summary>
        /// 取得或設定 鏡像捲動區藍色成份
        /// </summary>
        public TI EF {
            get { return scrollBlue; }
            set {
                scrollBlue = value.X ? EH.GB : value;
                SetColor(CH.DB, scrollBlue);
            }
        }

        /// <summary>
        /// 取得或設定 一般控制項反白顏色
        /// </summary>
        public TI FF {
            get { return highlightBack; }
            set {
                highlightBack = value.X ? EH.HB : value;
                SetColor(CH.EB, highlightBack);
            }
        }

        /// <summary>
        /// 取得或設定 預設底色
        /// </summary>
        public TI GF {
            get { return defaultBack; }
            set {
                // Falls back to the current FF value (highlightBack) rather than to an EH entry,
                // and writes no table slot.
                defaultBack = value.X ? FF : value;
            }
        }

        /// <summary>
        /// 取得或設定 滑入圖示的顏色
        /// </summary>
        public TI HF {
            get { return iconGlow; }
            set {
                // Two-level fallback: value when value.X is false; otherwise workBorderShade,
                // unless that also has X set, in which case TI.O. workBorderShade is read only at
                // this moment, so later HE sets do not change iconGlow.
                iconGlow = value.X ? (workBorderShade.X ? TI.O : workBorderShade) : value;
            }
        }

        internal TI IF
        {
            get
            {
                // Returns menuLight, the value derived from menuBack, when
                // TI.T(smallCaptionShadow, EH.P) holds, and smallCaptionShadow otherwise. It is
                // evaluated on every read, so it follows later NE and QE sets.
                return (TI.T(smallCaptionShadow, EH.P)) ? menuLight : smallCaptionShadow;
            }
        }

        /// <summary>
        /// 取得 選單的底色
        /// </summary>
        public TI JF {
            // JF through NF are read-only views of the same fields that QE, XE, VE, RE and WE set.
            get { return menuBack; }
        }

        /// <summary>
        /// 取得 按鈕，一般狀態底色
        /// </summary>
        public TI KF {
            get { return buttonUpBack; }
        }

        /// <summary>
        /// 取得 一般控制項文字顏色
        /// </summary>
        public TI LF {
            get { return controlFore; }
        }

        /// <summary>
        /// 取得 狀態列的底色
        /// </summary>
        public TI MF {
            get { return statusBack; }
        }

        /// <summary>
        /// 取得 按鈕文字顏色
        /// </summary>
        public TI NF {
            get { return buttonFore; }
        }

        public static int OF
        {
            get { return DefaultSplitterRange; }
        }

        public static int PF
        {
            get { return DefaultTextAreaHeight; }
        }

        public static int QF
        {
            get { return DefaultCheckBoxSize; }
        }

        public static int RF
        {
            get { return DefaultToolCaptionHeight; }
        }

        public static int SF
        {
            get { return DefaultScrollWidth; }
        }

        public static int TF
        {
            get { return DefaultComboHeight; }
        }

        public static int UF
        {
            get { return DefaultComboWidth; }
        }
        #endregion

        #region 方法【Methods...】

        ///<summary>
        /// 建構函式：SYSMETRICS 預設的建構函式。
        /// <para>【Constructor - SYSMETRICS】</para>
        ///</summary>
        public DO()
        {
            // Both splitter ranges start from one constant, as do both text-area heights and the
            // checkbox width and height.
            splitterDragRange = DefaultSplitterRange;
            splitterRange = DefaultSplitterRange;
            readOnlyTextHeight = DefaultTextAreaHeight;
            editTextHeight = DefaultTextAreaHeight;
            checkBoxWidth = DefaultCheckBoxSize;
            checkBoxHeight = DefaultCheckBoxSize;
            comboHeight = DefaultComboHeight;
            comboWidth = DefaultComboWidth;

            toolCaptionHeight = DefaultToolCaptionHeight;
            vScrollWidth = DefaultScrollWidth;
            panelHeight = DefaultPanelHeight;
            radioWidth = DefaultRadioWidth;

            // Each font is built once here from the SystemFonts value read at construction;
            // nothing in this class refreshes it afterwards.
            captionFont = new FJ(System.Drawing.SystemFonts.CaptionFont);
            smallCaptionFont = new FJ(System.Drawing.SystemFonts.SmallCaptionFont);
            statusFont = new FJ(System.Drawing.SystemFonts.StatusFont);
            menuFont = new FJ(System.Drawing.SystemFonts.MenuFont);

            // Both tables have 31 slots to cover indices 0 to 30. EH.C is copied in at offset 0,
            // so it cannot hold more than 31 entries without CopyTo throwing. Later writes replace
            // slots in this array only.
            colors = new TI[31];
            brushes = new GJ[31];
            EH.C.CopyTo(colors, 0);

            // Each of the 31 slots, 0 to 30, seeds exactly one named field; slot 12
            // (smallCaptionShadow) is assigned last, out of sequence, which does not change the
            // result.
            ctrlBorder = colors[0];
            ctrlBorderTint = colors[1];
            ctrlBorderShade = colors[2];
            ctrlBorderShadow = colors[3];
            workBorder = colors[4];
            workBorderTint = colors[5];
            workBorderShade = colors[6];
            workBorderShadow = colors[7];
            captionBack = colors[8];
            captionFore = colors[9];
            captionForeShadow = colors[10];
            smallCaptionFore = colors[11];
            captionGradFrom = colors[13];
            captionGradTo = colors[14];
            menuBack = colors[15];
            statusBack = colors[16];
            messageBack = colors[17];
            messageFore = colors[18];
            workspace = colors[19];
            controlFore = colors[20];
            buttonFore = colors[21];
            buttonUpBack = colors[22];
            buttonHotBack = colors[23];
            buttonDownBack = colors[24];
            buttonDisabledBack = colors[25];
            controlBack = colors[26];
            scrollRed = colors[27];
            scrollGreen = colors[28];
            scrollBlue = colors[29];
            highlightBack = colors[30];
            smallCaptionShadow = colors[12];

            // defaultBack is built from highlightBack.Z directly, not through GF, so GF's fallback
            // is not involved at construction.
            defaultBack = new TI(highlightBack.Z);

            // The two owned GJ objects and menuLight are derived from the seeded colours. The QE
            // and GE setters repeat these derivations when those colours change, while the GJ
            // slots in the table wait for XC.
            menuBrush = new GJ(menuBack);
            workBorderTintBrush = new GJ(workBorderTint);
            menuLight = new TI(System.Windows.Forms.ControlPaint.Light(menuBack.V(), 0.2f));

            // Drawer colours and SI entries are created in the same order, so drawers[i] is always
            // built from drawerColors[i].
            drawerColors = new TI[5];
            drawerColors[0] = menuBack;
            drawerColors[1] = buttonUpBack;
            drawerColors[2] = controlFore;
            drawerColors[3] = statusBack;
            drawerColors[4] = buttonFore;

            drawers = new SI[5];
            drawers[0] = new SI(menuBack);
            drawers[1] = new SI(buttonUpBack);
            drawers[2] = new SI(controlFore);
            drawers[3] = new SI(statusBack);
            drawers[4] = new SI(buttonFore);
        }
        #endregion
        #endregion

        // private
        #region private
        ~DO()
        {
            // VC does work only when disposing is true, so finalization on its own releases none
            // of the fonts, GJ objects or SI entries.
            VC(false);
        }

        public override string ToString()
        {
            return "SYSMETRICS";
        }

        public void Dispose()
        {
            // VC releases everything; SuppressFinalize then keeps the finalizer from running
            // later.
            VC(true);
            System.GC.SuppressFinalize(this);
        }

        internal void VC(bool disposing)
        {
            // Guarded by disposed, so repeated Dispose calls do nothing, and a false disposing
            // value, as from the finalizer, skips the whole block.
            if (disposing && !disposed)
            {
                if (captionFont != null)
                    captionFont.Dispose();
                if (smallCaptionFont != null)
                    smallCaptionFont.Dispose();
                if (statusFont != null)
                    statusFont.Dispose();
                if (menuFont != null)
                    menuFont.Dispose();
                if (messageFont != null)
                    messageFont.Dispose();
                if (buttonFont != null)
                    buttonFont.Dispose();
                if (menuBrush != null)
                    menuBrush.Dispose();
                if (workBorderTintBrush != null)
                    workBorderTintBrush.Dispose();
                // Only slots that XC or SetColor actually filled are non-null; each of these is
                // disposed and its slot cleared.
                for (int i = 0; i < brushes.Length; i++)
                {
                    if (brushes[i] != null)
                    {
                        brushes[i].Dispose();
                        brushes[i] = null;
                    }
                }
                // All five SI entries exist from the constructor, but each is still null-checked
                // before disposal.
                if (drawers[0] != null)
                    drawers[0].Dispose();
                if (drawers[1] != null)
                    drawers[1].Dispose();
                if (drawers[2] != null)
                    drawers[2].Dispose();
                if (drawers[3] != null)
                    drawers[3].Dispose();
                if (drawers[4] != null)
                    drawers[4].Dispose();

                // After this block colors, brushes, drawers and drawerColors are null. WC, XC and
                // every table-writing colour setter then throw NullReferenceException, and AD and
                // BD return null, so the instance must not be used after Dispose.
                captionFont = null;
                smallCaptionFont = null;
                statusFont = null;
                menuFont = null;
                messageFont = null;
                buttonFont = null;
                brushes = null;
                colors = null;
                drawers = null;
                drawerColors = null;
                menuBrush = null;
                workBorderTintBrush = null;

                disposed = true;
            }
        }

        /// <summary>
        /// 取得指定項目符的 TI
        /// </summary>
        public TI WC(CH ch)
        {
            // Indexes the table directly by the CH value; a value outside 0 to 30 throws
            // IndexOutOfRangeException.
            return colors[(int)ch];
        }

        /// <summary>
        /// Maps the KnownColor through DH.E and reads the same table, so it returns the same values
        /// as the CH overload.
        /// </summary>
        public TI WC(System.Drawing.KnownColor kc)
        {
            return colors[(int) DH.E(kc)];
        }

        /// <summary>
        /// 取得指定項目符的 GJ
        /// </summary>
        public GJ XC(System.Drawing.KnownColor kc)
        {
            // Routes DH.E(kc) into the brush lookup, sharing one cache with the CH overload.
            return XC(DH.E(kc));
        }

        /// <summary>
        /// Creates the GJ for a slot from its current colour on first request and caches it. Later
        /// calls return that instance until SetColor replaces it, and VC disposes it, so callers do
        /// not own it. Example: calling XC(CH.P), setting QE, then calling XC(CH.P) again returns
        /// the replacement GJ built by SetColor; the first one is disposed.
        /// </summary>
        public GJ XC(CH ch)
        {
            GJ brush = brushes[(int)ch];
            if (brush == null)
            {
                brush = new GJ(colors[(int)ch]);
                brushes[(int)ch] = brush;
            }
            return brush;
        }

        /// <summary>
        /// Updates a slot and, only if a GJ was already cached there, disposes it and caches a new
        /// one for the new colour. An uncached slot stays null, so XC later builds it from the new
        /// value.
        /// </summary>
        private void SetColor(CH ch, TI ohcolor)
        {
            colors[(int)ch] = ohcolor;
            GJ brush = brushes[(int)ch];
            if (brush != null)
            {
                brush.Dispose();
                brush = new GJ(ohcolor);
                brushes[(int)ch] = brush;
            }
        }
        /// <summary>
        /// Applies the same rule to the drawer tables; because the constructor creates all five SI
        /// entries, every call disposes one entry and replaces it.
        /// </summary>
        private void SetDrawerColor(XL xl, TI ohcolor)
        {
            drawerColors[(int)xl] = ohcolor;
            SI drawer = drawers[(int)xl];
            if (drawer != null)
            {
                drawer.Dispose();
                drawer = new SI(ohcolor);
                drawers[(int)xl] = drawer;
            }
        }
        #endregion
    }
}
