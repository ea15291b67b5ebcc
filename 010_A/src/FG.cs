/*
 * Loads a skin from an IJ reader into one OI per control kind, plus a globals section and a
 * system-metrics section, then patches a few values after loading. The results are exposed through
 * read-only properties and a case-insensitive name table. The path and stream constructors open
 * their own reader, run Load and dispose the reader. The IJ constructor uses the caller's reader
 * and also builds the table. Load copies the header data first, then LoadParts reads the sections
 * in a fixed order before setting derived values such as sysMetrics.TE and captionButtonsDiffer.
 * Dispose releases the metrics and every control object once, while the finalizer path releases
 * nothing.
 */
using System;
using System.Collections;
using System.IO;
using TelsaNex.Drawing;
using TelsaNex.VisualStyles;

namespace A
{
    /// <summary>
    /// Each loaded section lives in its own field, and all of them except themeInfo are null again
    /// after DB(true) runs.
    /// </summary>
    internal sealed class FG : IDisposable
    {
        /// <summary>
        /// Holds the result of cloning reader.L in Load rather than reader.L itself, and DB leaves
        /// it set.
        /// </summary>
        private NI themeInfo;
        private JH globals;
        private DO sysMetrics;
        private OI label;
        private OI pushButton;
        private OI checkBox;
        private OI radioButton;
        private OI groupBox;
        private OI comboBox;
        private OI edit;
        private OI listBox;
        private OI horizontalScrollBar;
        private OI verticalScrollBar;
        private OI spin;
        private OI toolBar;
        private OI status;
        private OI listView;
        private OI treeView;
        private OI header;
        private OI progress;
        private OI tab;
        private OI dateTimePicker;
        private OI trackBar;
        private OI window;
        /// <summary>
        /// Maps a section or part name to its loaded object. Only BuildPropertyTable fills it, so
        /// it stays null for instances built from a path or stream, and DB clears it and sets it to
        /// null.
        /// </summary>
        private Hashtable properties;
        private string skinName;
        private string skinSource;
        private bool captionButtonsDiffer;
        /// <summary>
        /// Guards DB so that a second Dispose call does nothing.
        /// </summary>
        private bool disposed;

        /// <summary>
        /// The reader is created here and disposed as soon as Load returns, so everything the
        /// instance keeps must be taken out of it by then. This path builds no property table.
        /// </summary>
        public FG(string path)
        {
            using (IJ reader = new IJ(path))
            {
                Load(reader);
            }
        }

        /// <summary>
        /// Works like the path constructor: the reader over the stream is disposed after Load, and
        /// no property table is built.
        /// </summary>
        public FG(Stream stream)
        {
            using (IJ reader = new IJ(stream))
            {
                Load(reader);
            }
        }

        /// <summary>
        /// The caller keeps ownership of the reader, which is not disposed here. This is the only
        /// constructor that fills properties, and that must follow Load because the table reads the
        /// fields Load sets.
        /// </summary>
        public FG(IJ reader)
        {
            Load(reader);
            BuildPropertyTable();
        }

        /// <summary>
        /// Calls DB(false), which does nothing, so an instance that was never disposed releases
        /// none of its parts on finalization.
        /// </summary>
        ~FG()
        {
            DB(false);
        }

        /// <summary>
        /// Suppresses finalization after releasing, since the finalizer would only call DB(false).
        /// </summary>
        public void Dispose()
        {
            DB(true);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Work happens only when disposing is true and only once. globals is set to null without
        /// being disposed, and themeInfo is left alone.
        /// </summary>
        internal void DB(bool disposing)
        {
            if (disposing && !disposed)
            {
                if (sysMetrics != null) sysMetrics.Dispose();
                if (label != null) label.Dispose();
                if (pushButton != null) pushButton.Dispose();
                if (checkBox != null) checkBox.Dispose();
                if (radioButton != null) radioButton.Dispose();
                if (groupBox != null) groupBox.Dispose();
                if (comboBox != null) comboBox.Dispose();
                if (edit != null) edit.Dispose();
                if (listBox != null) listBox.Dispose();
                if (horizontalScrollBar != null) horizontalScrollBar.Dispose();
                if (verticalScrollBar != null) verticalScrollBar.Dispose();
                if (spin != null) spin.Dispose();
                if (toolBar != null) toolBar.Dispose();
                if (status != null) status.Dispose();
                if (listView != null) listView.Dispose();
                if (treeView != null) treeView.Dispose();
                if (header != null) header.Dispose();
                if (progress != null) progress.Dispose();
                if (tab != null) tab.Dispose();
                if (trackBar != null) trackBar.Dispose();
                if (dateTimePicker != null) dateTimePicker.Dispose();
                if (window != null) window.Dispose();
                // The table is cleared and then set to null, so IC returns null after disposal,
                // like every accessor backed by a field that is nulled here.
                if (properties != null) properties.Clear();
                properties = null;
                globals = null;
                sysMetrics = null;
                label = null;
                pushButton = null;
                checkBox = null;
                radioButton = null;
                groupBox = null;
                comboBox = null;
                edit = null;
                listBox = null;
                horizontalScrollBar = null;
                verticalScrollBar = null;
                spin = null;
                toolBar = null;
                status = null;
                listView = null;
                treeView = null;
                header = null;
                progress = null;
                tab = null;
                dateTimePicker = null;
                trackBar = null;
                window = null;
                disposed = true;
            }
        }

        private void Load(IJ reader)
        {
            // themeInfo takes a clone of reader.L, skinName reads M directly from reader.L, and
            // skinSource takes K. All three are read before LoadParts.
            themeInfo = (NI)reader.L.Clone();
            skinName = reader.L.M;
            skinSource = reader.K;
            LoadParts(reader);
        }

        private void LoadParts(IJ reader)
        {
            // sysMetrics must be read first, because the fix-ups after the section reads assign
            // and read its fields.
            sysMetrics = reader.V();
            globals = reader.U();
            // Each control gets one OI from reader.S with its section name and, where given, its
            // part names in order. A part's position in the array fixes its index in F, which the
            // code below and BuildPropertyTable rely on: for example, TAB.BODY is tab.F[9] and
            // WINDOW.CLOSEBUTTON is window.F[17].
            label = reader.S("LABEL");
            pushButton = reader.S("BUTTON.PUSHBUTTON");
            radioButton = reader.S("BUTTON.RADIOBUTTON");
            checkBox = reader.S("BUTTON.CHECKBOX");
            groupBox = reader.S("BUTTON.GROUPBOX");
            comboBox = reader.S("COMBOBOX", new string[] { "COMBOBOX.DROPDOWNBUTTON", "COMBOBOX(HOT)", "COMBOBOX(DISABLED)" });
            edit = reader.S("EDIT");
            listBox = reader.S("LISTBOX");
            spin = reader.S("SPIN", new string[] { "SPIN.UP", "SPIN.DOWN", "SPIN.UPHORZ", "SPIN.DOWNHORZ" });
            toolBar = reader.S("TOOLBAR", new string[] { "TOOLBAR.BUTTON", "TOOLBAR.DROPDOWNBUTTON", "TOOLBAR.SPLITBUTTON", "TOOLBAR.SPLITBUTTONDROPDOWN", "TOOLBAR.SEPARATOR", "TOOLBAR.SEPARATORVERT" });
            status = reader.S("STATUS", new string[] { "STATUS.PANE", "STATUS.GRIPPERPANE", "STATUS.GRIPPER" });
            listView = reader.S("LISTVIEW", new string[] { "LISTVIEW.LISTITEM", "LISTVIEW.LISTGROUP", "LISTVIEW.LISTDETAIL", "LISTVIEW.LISTSORTEDDETAI", "LISTVIEW.EMPTYTEXT" });
            treeView = reader.S("TREEVIEW", new string[] { "TREEVIEW.TREEITEM", "TREEVIEW.GLYPH", "TREEVIEW.BRANCH" });
            header = reader.S("HEADER", new string[] { "HEADER.HEADERITEM", "HEADER.HEADERITEMLEFT", "HEADER.HEADERITEMRIGHT", "HEADER.HEADERSORTARROW" });
            progress = reader.S("PROGRESS", new string[] { "PROGRESS.BAR", "PROGRESS.BARVERT", "PROGRESS.CHUNK", "PROGRESS.CHUNKVERT" });
            tab = reader.S("TAB", new string[] { "TAB.TABITEM", "TAB.TABITEMLEFTEDGE", "TAB.TABITEMRIGHTEDGE", "TAB.TABITEMBOTHEDGE", "TAB.TOPTABITEM", "TAB.TOPTABITEMLEFTEDGE", "TAB.TOPTABITEMRIGHTEDGE", "TAB.TOPTABITEMBOTHEDGE", "TAB.PANE", "TAB.BODY", "TAB.BOTTOMTABITEM", "TAB.BOTTOMTABITEMLEFTEDGE", "TAB.BOTTOMTABITEMRIGHTEDGE", "TAB.BOTTOMTABITEMBOTHEDGE", "TAB.BOTTOMPANE", "TAB.BOTTOMBODY" });
            dateTimePicker = reader.S("DATETIMEPICKER", new string[] { "DATETIMEPICKER.DROPDOWNBUTTON" });
            trackBar = reader.S("TRACKBAR", new string[] { "TRACKBAR.TRACK", "TRACKBAR.TRACKVERT", "TRACKBAR.THUMB", "TRACKBAR.THUMBBOTTOM", "TRACKBAR.THUMBTOP", "TRACKBAR.THUMBVERT", "TRACKBAR.THUMBLEFT", "TRACKBAR.THUMBRIGHT", "TRACKBAR.TICS", "TRACKBAR.TICSVERT" });
            // SCROLLBAR.SIZEBOX is the last window part, at index 25, rather than a part of either
            // scroll bar.
            window = reader.S("WINDOW", new string[] { "WINDOW.CAPTION", "WINDOW.SMALLCAPTION", "WINDOW.MINCAPTION", "WINDOW.SMALLMINCAPTION", "WINDOW.MAXCAPTION", "WINDOW.SMALLMAXCAPTION", "WINDOW.FRAMELEFT", "WINDOW.FRAMERIGHT", "WINDOW.FRAMEBOTTOM", "WINDOW.SMALLFRAMELEFT", "WINDOW.SMALLFRAMERIGHT", "WINDOW.SMALLFRAMEBOTTOM", "WINDOW.SYSBUTTON", "WINDOW.MDISYSBUTTON", "WINDOW.MINBUTTON", "WINDOW.MDIMINBUTTON", "WINDOW.MAXBUTTON", "WINDOW.CLOSEBUTTON", "WINDOW.SMALLCLOSEBUTTON", "WINDOW.MDICLOSEBUTTON", "WINDOW.RESTOREBUTTON", "WINDOW.MDIRESTOREBUTTON", "WINDOW.HELPBUTTON", "WINDOW.MDIHELPBUTTON", "WINDOW.DIALOG", "SCROLLBAR.SIZEBOX" });
            // The scroll bars are assembled by hand. One arrow-button object is read once and
            // placed in slots 0 and 1 of both the horizontal and the vertical part arrays, so all
            // four slots refer to the same CO.
            CO arrowButton = reader.W("SCROLLBAR.ARROWBTN");
            CO horizontalBase = reader.W("SCROLLBAR");
            // The two empty names only reserve slots 0 and 1, which are overwritten right after.
            // Slots 2 to 5 follow the order of the names given.
            CO[] horizontalParts = reader.T(new string[] { "", "", "SCROLLBAR.THUMBBTNHORZ", "SCROLLBAR.GRIPPERHORZ", "SCROLLBAR.LOWERTRACKHORZ", "SCROLLBAR.UPPERTRACKHORZ" });
            horizontalParts[0] = arrowButton;
            horizontalParts[1] = arrowButton;
            horizontalScrollBar = new OI(horizontalBase, horizontalParts);
            // W is called again for the vertical base instead of reusing horizontalBase.
            CO verticalBase = reader.W("SCROLLBAR");
            CO[] verticalParts = reader.T(new string[] { "", "", "SCROLLBAR.THUMBBTNVERT", "SCROLLBAR.GRIPPERVERT", "SCROLLBAR.LOWERTRACKVERT", "SCROLLBAR.UPPERTRACKVERT" });
            verticalParts[0] = arrowButton;
            verticalParts[1] = arrowButton;
            verticalScrollBar = new OI(verticalBase, verticalParts);
            // TE is derived from the push button's base values and sysMetrics.IE. The button kinds
            // below fall back to it, so it must be set before those checks.
            sysMetrics.TE = MM.P(pushButton.E, sysMetrics.IE);
            // For each button kind, a ZH whose X flag is set is replaced by sysMetrics.TE, and a
            // ZH without the flag keeps the skin's own value.
            TI pushButtonColor = pushButton.E.ZH;
            if (pushButtonColor.X) pushButton.E.ZH = sysMetrics.TE;
            TI radioButtonColor = radioButton.E.ZH;
            if (radioButtonColor.X) radioButton.E.ZH = sysMetrics.TE;
            TI checkBoxColor = checkBox.E.ZH;
            if (checkBoxColor.X) checkBox.E.ZH = sysMetrics.TE;
            if (groupBox.E.ZH.X) groupBox.E.ZH = sysMetrics.TE;
            // When the SYSMETRICS section has no APPWORKSPACE key, NE copies RE; when the key is
            // present, NE keeps the value that was read.
            if (!reader.M["SYSMETRICS"].H("APPWORKSPACE")) sysMetrics.NE = sysMetrics.RE;
            // A zero ND or QD counts as unset and takes MD or SD. For example, ND 0 with MD 18
            // gives ND 18, while ND 20 stays 20.
            if (sysMetrics.ND == 0) sysMetrics.ND = sysMetrics.MD;
            if (sysMetrics.QD == 0) sysMetrics.QD = sysMetrics.SD;
            // The tab body is patched only when the skin has a TAB.BODY section, and F[9] is that
            // part.
            if (reader.M.G("TAB.BODY"))
            {
                CO tabBody = tab.F[9];
                // Without an explicit SIZINGTYPE key, the body's BJ is forced to Tile.
                if (!reader.M["TAB.BODY"].H("SIZINGTYPE")) tabBody.BJ = SizingType.Tile;
                RJ bodyImage = MM.U(tabBody);
                // CF takes Z from MM.U's result only when that result is not null.
                if (bodyImage != null) tabBody.CF = bodyImage.Z;
            }
            // Indices 17, 14 and 16 are the close, min and max buttons in the WINDOW part list
            // above.
            DJ closeButton = MM.X(window.F[17]);
            if (!closeButton.I)
            {
                DJ minButton = MM.X(window.F[14]);
                DJ maxButton = MM.X(window.F[16]);
                // This is true when the close button's TB differs from the min or the max button's
                // TB. For example, TB values 5, 5 and 7 give true, while 5, 5 and 5 give false.
                captionButtonsDiffer = (closeButton.TB != minButton.TB || closeButton.TB != maxButton.TB);
            }
            // EF is set on the base parts of the list box, edit, list view, tree view and
            // date-time picker, whatever the skin says.
            listBox.E.EF = true;
            edit.E.EF = true;
            listView.E.EF = true;
            treeView.E.EF = true;
            dateTimePicker.E.EF = true;
            // The combo box base's UH is reset to empty margins, whatever the skin set.
            comboBox.E.UH = Margins.Empty;
        }

        private void BuildPropertyTable()
        {
            // Both the hash code provider and the comparer ignore case, so "window.caption" finds
            // the WINDOW.CAPTION entry.
            properties = new Hashtable(CaseInsensitiveHashCodeProvider.DefaultInvariant, StringComparer.OrdinalIgnoreCase);
            properties["GLOBALS"] = globals;
            properties["SYSMETRICS"] = sysMetrics;
            properties["LABEL"] = label.E;
            properties["BUTTON.PUSHBUTTON"] = pushButton.E;
            properties["BUTTON.RADIOBUTTON"] = radioButton.E;
            properties["BUTTON.CHECKBOX"] = checkBox.E;
            properties["BUTTON.GROUPBOX"] = groupBox.E;
            properties["COMBOBOX"] = comboBox.E;
            properties["COMBOBOX.DROPDOWNBUTTON"] = comboBox.F[0];
            properties["COMBOBOX(HOT)"] = comboBox.F[1];
            properties["COMBOBOX(DISABLED)"] = comboBox.F[2];
            properties["EDIT"] = edit.E;
            properties["LISTBOX"] = listBox.E;
            // SCROLLBAR maps only to the vertical bar's base; the horizontal base has no key.
            properties["SCROLLBAR"] = verticalScrollBar.E;
            properties["SCROLLBAR.ARROWBTN"] = horizontalScrollBar.F[0];
            properties["SCROLLBAR.THUMBBTNHORZ"] = horizontalScrollBar.F[2];
            properties["SCROLLBAR.GRIPPERHORZ"] = horizontalScrollBar.F[3];
            properties["SCROLLBAR.LOWERTRACKHORZ"] = horizontalScrollBar.F[4];
            properties["SCROLLBAR.UPPERTRACKHORZ"] = horizontalScrollBar.F[5];
            // SCROLLBAR.ARROWBTN is assigned twice, but both values are the shared arrow-button
            // object, so the second write leaves the entry unchanged.
            properties["SCROLLBAR.ARROWBTN"] = verticalScrollBar.F[0];
            properties["SCROLLBAR.THUMBBTNVERT"] = verticalScrollBar.F[2];
            properties["SCROLLBAR.GRIPPERVERT"] = verticalScrollBar.F[3];
            properties["SCROLLBAR.LOWERTRACKVERT"] = verticalScrollBar.F[4];
            properties["SCROLLBAR.UPPERTRACKVERT"] = verticalScrollBar.F[5];
            properties["SPIN"] = spin.E;
            properties["SPIN.UP"] = spin.F[0];
            properties["SPIN.DOWN"] = spin.F[1];
            properties["SPIN.UPHORZ"] = spin.F[2];
            properties["SPIN.DOWNHORZ"] = spin.F[3];
            properties["TOOLBAR"] = toolBar.E;
            properties["TOOLBAR.BUTTON"] = toolBar.F[0];
            properties["TOOLBAR.DROPDOWNBUTTON"] = toolBar.F[1];
            properties["TOOLBAR.SPLITBUTTON"] = toolBar.F[2];
            properties["TOOLBAR.SPLITBUTTONDROPDOWN"] = toolBar.F[3];
            properties["TOOLBAR.SEPARATOR"] = toolBar.F[4];
            properties["TOOLBAR.SEPARATORVERT"] = toolBar.F[5];
            properties["STATUS"] = status.E;
            properties["STATUS.PANE"] = status.F[0];
            properties["STATUS.GRIPPERPANE"] = status.F[1];
            properties["STATUS.GRIPPER"] = status.F[2];
            // The list view's parts and the tree view's parts other than GLYPH (F[1]) get no key.
            // The TAB entries also stop at F[9], leaving out the bottom tab parts.
            properties["LISTVIEW"] = listView.E;
            properties["TREEVIEW"] = treeView.E;
            properties["TREEVIEW.GLYPH"] = treeView.F[1];
            properties["HEADER"] = header.E;
            properties["HEADER.HEADERITEM"] = header.F[0];
            properties["HEADER.HEADERITEMLEFT"] = header.F[1];
            properties["HEADER.HEADERITEMRIGHT"] = header.F[2];
            properties["HEADER.HEADERSORTARROW"] = header.F[3];
            properties["PROGRESS"] = progress.E;
            properties["PROGRESS.BAR"] = progress.F[0];
            properties["PROGRESS.BARVERT"] = progress.F[1];
            properties["PROGRESS.CHUNK"] = progress.F[2];
            properties["PROGRESS.CHUNKVERT"] = progress.F[3];
            properties["TAB"] = tab.E;
            properties["TAB.TABITEM"] = tab.F[0];
            properties["TAB.TABITEMLEFTEDGE"] = tab.F[1];
            properties["TAB.TABITEMRIGHTEDGE"] = tab.F[2];
            properties["TAB.TABITEMBOTHEDGE"] = tab.F[3];
            properties["TAB.TOPTABITEM"] = tab.F[4];
            properties["TAB.TOPTABITEMLEFTEDGE"] = tab.F[5];
            properties["TAB.TOPTABITEMRIGHTEDGE"] = tab.F[6];
            properties["TAB.TOPTABITEMBOTHEDGE"] = tab.F[7];
            properties["TAB.PANE"] = tab.F[8];
            properties["TAB.BODY"] = tab.F[9];
            properties["TRACKBAR"] = trackBar.E;
            properties["TRACKBAR.TRACK"] = trackBar.F[0];
            properties["TRACKBAR.TRACKVERT"] = trackBar.F[1];
            properties["TRACKBAR.THUMB"] = trackBar.F[2];
            properties["TRACKBAR.THUMBBOTTOM"] = trackBar.F[3];
            properties["TRACKBAR.THUMBTOP"] = trackBar.F[4];
            properties["TRACKBAR.THUMBVERT"] = trackBar.F[5];
            properties["TRACKBAR.THUMBLEFT"] = trackBar.F[6];
            properties["TRACKBAR.THUMBRIGHT"] = trackBar.F[7];
            properties["TRACKBAR.TICS"] = trackBar.F[8];
            properties["TRACKBAR.TICSVERT"] = trackBar.F[9];
            properties["DATETIMEPICKER"] = dateTimePicker.E;
            properties["DATETIMEPICKER.DROPDOWNBUTTON"] = dateTimePicker.F[0];
            properties["WINDOW"] = window.E;
            properties["WINDOW.CAPTION"] = window.F[0];
            properties["WINDOW.SMALLCAPTION"] = window.F[1];
            properties["WINDOW.MINCAPTION"] = window.F[2];
            properties["WINDOW.SMALLMINCAPTION"] = window.F[3];
            properties["WINDOW.MAXCAPTION"] = window.F[4];
            properties["WINDOW.SMALLMAXCAPTION"] = window.F[5];
            properties["WINDOW.FRAMELEFT"] = window.F[6];
            properties["WINDOW.FRAMERIGHT"] = window.F[7];
            properties["WINDOW.FRAMEBOTTOM"] = window.F[8];
            properties["WINDOW.SMALLFRAMELEFT"] = window.F[9];
            properties["WINDOW.SMALLFRAMERIGHT"] = window.F[10];
            properties["WINDOW.SMALLFRAMEBOTTOM"] = window.F[11];
            properties["WINDOW.SYSBUTTON"] = window.F[12];
            properties["WINDOW.MDISYSBUTTON"] = window.F[13];
            properties["WINDOW.MINBUTTON"] = window.F[14];
            properties["WINDOW.MDIMINBUTTON"] = window.F[15];
            properties["WINDOW.MAXBUTTON"] = window.F[16];
            properties["WINDOW.CLOSEBUTTON"] = window.F[17];
            properties["WINDOW.SMALLCLOSEBUTTON"] = window.F[18];
            properties["WINDOW.MDICLOSEBUTTON"] = window.F[19];
            properties["WINDOW.RESTOREBUTTON"] = window.F[20];
            properties["WINDOW.MDIRESTOREBUTTON"] = window.F[21];
            properties["WINDOW.HELPBUTTON"] = window.F[22];
            properties["WINDOW.MDIHELPBUTTON"] = window.F[23];
            properties["WINDOW.DIALOG"] = window.F[24];
            properties["SCROLLBAR.SIZEBOX"] = window.F[25];
        }

        /// <summary>
        /// Returns 31 values, the Z of each sysMetrics entry from BE through FF in a fixed order,
        /// so an index selects one entry. For example, TE, set in LoadParts, is index 18, and NE,
        /// which may have been copied from RE, is index 12. After DB has set sysMetrics to null,
        /// this throws NullReferenceException.
        /// </summary>
        public int[] HB()
        {
            return new int[]
            {
                sysMetrics.BE.Z,
                sysMetrics.CE.Z,
                sysMetrics.DE.Z,
                sysMetrics.EE.Z,
                sysMetrics.FE.Z,
                sysMetrics.GE.Z,
                sysMetrics.HE.Z,
                sysMetrics.IE.Z,
                sysMetrics.JE.Z,
                sysMetrics.KE.Z,
                sysMetrics.LE.Z,
                sysMetrics.ME.Z,
                sysMetrics.NE.Z,
                sysMetrics.OE.Z,
                sysMetrics.PE.Z,
                sysMetrics.QE.Z,
                sysMetrics.RE.Z,
                sysMetrics.SE.Z,
                sysMetrics.TE.Z,
                sysMetrics.UE.Z,
                sysMetrics.VE.Z,
                sysMetrics.WE.Z,
                sysMetrics.XE.Z,
                sysMetrics.YE.Z,
                sysMetrics.ZE.Z,
                sysMetrics.AF.Z,
                sysMetrics.BF.Z,
                sysMetrics.CF.Z,
                sysMetrics.DF.Z,
                sysMetrics.EF.Z,
                sysMetrics.FF.Z,
            };
        }

        /// <summary>
        /// Returns the name read from reader.L.M at load time.
        /// </summary>
        public string IB => skinName;

        public string JB => skinSource;

        /// <summary>
        /// Stays false unless LoadParts found caption buttons with differing TB values.
        /// </summary>
        public bool KB => captionButtonsDiffer;

        public OI LB => pushButton;

        public OI MB => label;

        public OI NB => checkBox;

        public OI OB => radioButton;

        public OI PB => groupBox;

        public OI QB => comboBox;

        public OI RB => edit;

        public OI SB => listBox;

        /// <summary>
        /// TB and UB return the hand-built scroll bars, which share their arrow-button part.
        /// </summary>
        public OI TB => horizontalScrollBar;

        public OI UB => verticalScrollBar;

        public OI VB => spin;

        public OI WB => toolBar;

        public OI XB => status;

        public OI YB => listView;

        public OI ZB => treeView;

        public OI AC => header;

        public OI BC => progress;

        public OI CC => trackBar;

        public OI DC => tab;

        public OI EC => dateTimePicker;

        public OI FC => window;

        public JH GC => globals;

        public DO HC => sysMetrics;

        /// <summary>
        /// Null for instances not built from an IJ, and null after disposal.
        /// </summary>
        public Hashtable IC => properties;

        /// <summary>
        /// Returns the clone taken in Load; DB does not clear it, so it remains available after
        /// disposal.
        /// </summary>
        public NI JC => themeInfo;
    }
}
