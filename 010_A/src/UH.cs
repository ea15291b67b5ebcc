/*
 * Skins a DataGridView. The constructor saves fourteen of the grid's style colors. When skin.QB
 * holds, WM_PAINT and WM_PRINTCLIENT run through PL with an MI.Z/MI.AB pair around them. After UJ
 * runs with VH.X false, header cells are drawn through the grid's CellPainting event. The mouse
 * handlers keep hotCell on the header under the cursor and invalidate headers, so painting can
 * pick KL.A, KL.B or KL.C from hover, left button and selection. VJ and RJ remove the five
 * delegates UJ added, and eventsAttached keeps removal to one time.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace A
{
    internal sealed class UH : L
    {
        //////////////////////////////////////////////////////////////////////
        //
        // Private variables.
        //
        //////////////////////////////////////////////////////////////////////

        private DataGridView grid;
        /// <summary>
        /// Set through the GJ setter and read without a null check by the paint, cell-painting and
        /// color methods, so GJ must be assigned before any of them run.
        /// </summary>
        private EF skin;
        /// <summary>
        /// Column and row of the header cell under the mouse, in the order passed to the EJ
        /// constructor; EJ.J whenever the mouse is on a data cell or has left a header.
        /// </summary>
        private EJ hotCell;
        private Color[] originalColors;
        /// <summary>
        /// Raised by UJ just before subscribing and cleared when VJ or RJ unsubscribes, so the five
        /// handlers are removed only while they are attached.
        /// </summary>
        private bool eventsAttached;
        /// <summary>
        /// The delegates live in fields so that UJ, VJ and RJ add and remove the same instances.
        /// </summary>
        private DataGridViewCellPaintingEventHandler cellPaintingHandler;
        private DataGridViewCellEventHandler cellMouseEnterHandler;
        private DataGridViewCellEventHandler cellMouseLeaveHandler;
        private DataGridViewCellMouseEventHandler cellMouseDownHandler;
        private DataGridViewCellMouseEventHandler cellMouseUpHandler;

        //////////////////////////////////////////////////////////////////////
        //
        // Constructors.
        //
        //////////////////////////////////////////////////////////////////////

        public UH(DataGridView A)
            : base(A)
        {
            grid = A;
            // Snapshot layout: 0 BackgroundColor, 1 GridColor, 2 to 5 DefaultCellStyle back, fore,
            // selection back and selection fore, 6 to 9 the same four for row headers, 10 to 13
            // for column headers; ApplySkinColors and RestoreColors both rely on this index order.
            originalColors = new Color[14];
            originalColors[0] = grid.BackgroundColor;
            originalColors[1] = grid.GridColor;
            originalColors[2] = grid.DefaultCellStyle.BackColor;
            originalColors[3] = grid.DefaultCellStyle.ForeColor;
            originalColors[4] = grid.DefaultCellStyle.SelectionBackColor;
            originalColors[5] = grid.DefaultCellStyle.SelectionForeColor;
            originalColors[6] = grid.RowHeadersDefaultCellStyle.BackColor;
            originalColors[7] = grid.RowHeadersDefaultCellStyle.ForeColor;
            originalColors[8] = grid.RowHeadersDefaultCellStyle.SelectionBackColor;
            originalColors[9] = grid.RowHeadersDefaultCellStyle.SelectionForeColor;
            originalColors[10] = grid.ColumnHeadersDefaultCellStyle.BackColor;
            originalColors[11] = grid.ColumnHeadersDefaultCellStyle.ForeColor;
            originalColors[12] = grid.ColumnHeadersDefaultCellStyle.SelectionBackColor;
            originalColors[13] = grid.ColumnHeadersDefaultCellStyle.SelectionForeColor;
            this.cellPaintingHandler = new DataGridViewCellPaintingEventHandler(this.OnCellPainting);
            this.cellMouseEnterHandler = new DataGridViewCellEventHandler(this.OnCellMouseEnter);
            this.cellMouseLeaveHandler = new DataGridViewCellEventHandler(this.OnCellMouseLeave);
            this.cellMouseDownHandler = new DataGridViewCellMouseEventHandler(this.OnCellMouseDown);
            this.cellMouseUpHandler = new DataGridViewCellMouseEventHandler(this.OnCellMouseUp);
        }

        //////////////////////////////////////////////////////////////////////
        //
        // Internal methods.
        //
        //////////////////////////////////////////////////////////////////////

        protected override void QJ(ref Message A)
        {
            // Only the two paint messages get extra handling; every other message goes straight to
            // PL.
            switch (A.Msg)
            {
                case 0x000F:                // WM_PAINT
                    HandlePaint(ref A);
                    break;

                case 0x0318:                // WM_PRINTCLIENT
                    this.HandlePrintClient(ref A);
                    break;

                default:
                    this.PL(ref A);
                    break;
            }
        }

        //////////////////////////////////////////////////////////////////////

        private void HandlePaint(ref Message m)
        {
            if (!skin.QB)
            {
                this.PL(ref m);
            }
            else
            {
                // previous starts as AI.A, so the finally block has a value to pass to MI.AB even
                // if MI.Z itself throws.
                AI previous = AI.A;
                try
                {
                    // MI.Z's result is handed back to MI.AB in finally, which keeps the pair
                    // balanced even when PL throws partway through painting.
                    previous = MI.Z(AI.L, true);
                    this.PL(ref m);
                }
                finally
                {
                    MI.AB(previous);
                }
            }
        }

        /// <summary>
        /// Same sequence as HandlePaint, applied to WM_PRINTCLIENT so printed output goes through
        /// the same MI.Z/MI.AB bracket.
        /// </summary>
        private void HandlePrintClient(ref Message m)
        {
            if (!skin.QB)
            {
                this.PL(ref m);
            }
            else
            {
                AI previous = AI.A;
                try
                {
                    previous = MI.Z(AI.L, true);
                    this.PL(ref m);
                }
                finally
                {
                    MI.AB(previous);
                }
            }
        }

        //////////////////////////////////////////////////////////////////////

        public override void FJ()
        {
            base.FJ();
            // The layout pass after base.FJ runs only when HJ holds and the grid already has a
            // window handle.
            if (HJ && grid.IsHandleCreated)
            {
                grid.PerformLayout();
            }
        }

        public override bool LJ { get { return true; } }

        public override object GJ
        {
            get { return skin; }
            // A value that is not an EF throws here, before base.GJ is updated; null passes and
            // leaves skin null.
            set { skin = (EF)value; base.GJ = value; }
        }

        protected override void RJ(bool A)
        {
            // Teardown happens only for RJ(true) while KJ is false. Unsubscribing is skipped for a
            // disposed grid, but the references are dropped either way.
            if (A && !KJ)
            {
                if (eventsAttached && grid != null && !grid.IsDisposed)
                {
                    grid.CellPainting -= this.cellPaintingHandler;
                    grid.CellMouseEnter -= this.cellMouseEnterHandler;
                    grid.CellMouseLeave -= this.cellMouseLeaveHandler;
                    grid.CellMouseDown -= this.cellMouseDownHandler;
                    grid.CellMouseUp -= this.cellMouseUpHandler;
                    eventsAttached = false;
                    // Unlike VJ, this path also drops the delegates.
                    this.cellPaintingHandler = null;
                    this.cellMouseEnterHandler = null;
                    this.cellMouseLeaveHandler = null;
                    this.cellMouseDownHandler = null;
                    this.cellMouseUpHandler = null;
                }
                grid = null;
                skin = null;
                originalColors = null;
            }
            base.RJ(A);
        }

        protected override void UJ(IntPtr A)
        {
            base.UJ(A);
            // Cell events are hooked only when VH.X is false. VH sets X from CD.P() on NT 5.1 and
            // later and leaves it false on every other platform.
            if (!VH.X)
            {
                eventsAttached = true;
                grid.CellPainting += this.cellPaintingHandler;
                grid.CellMouseEnter += this.cellMouseEnterHandler;
                grid.CellMouseLeave += this.cellMouseLeaveHandler;
                grid.CellMouseDown += this.cellMouseDownHandler;
                grid.CellMouseUp += this.cellMouseUpHandler;
            }
        }

        protected override void VJ( IntPtr A )
        {
            base.VJ(A);
            // The delegates are kept, so a later UJ can subscribe them again.
            if (eventsAttached)
            {
                grid.CellPainting -= this.cellPaintingHandler;
                grid.CellMouseEnter -= this.cellMouseEnterHandler;
                grid.CellMouseLeave -= this.cellMouseLeaveHandler;
                grid.CellMouseDown -= this.cellMouseDownHandler;
                grid.CellMouseUp -= this.cellMouseUpHandler;
                eventsAttached = false;
            }
        }

        //////////////////////////////////////////////////////////////////////
        //
        // Private methods.
        //
        //////////////////////////////////////////////////////////////////////

        private void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (KJ || sender == null || e == null || e.Graphics == null)
            {
                return;
            }
            QJ buffer = null;
            IntPtr hdc = IntPtr.Zero;
            // Handled starts false, so any path that does not finish custom drawing leaves the
            // cell to the grid's own painting.
            e.Handled = false;
            try
            {
                // Only header cells are drawn here. A negative row index is a column header, a
                // negative column index a row header, and both negative is the top-left corner.
                if (e.RowIndex < 0 || e.ColumnIndex < 0)
                {
                    // The HDC must be given back before e.Graphics is used again, which is why
                    // ReleaseHdc comes before PaintContent below.
                    hdc = e.Graphics.GetHdc();
                    // skin.IB may return null; the HDC is then released at once and Handled stays
                    // false.
                    buffer = skin.IB(new Size(32, 32));

                    if (buffer != null)
                    {
                        // buffer.Y(hdc) pairs with the buffer.Z(hdc) call after drawing and the
                        // one in the catch block.
                        buffer.Y(hdc);

                        // The hot header shows KL.C while the left button is down and KL.B
                        // otherwise. Other headers show KL.C when selected and KL.A otherwise. For
                        // example, with hotCell (2, -1) and the left button held, column header 2
                        // draws KL.C and column header 3 draws KL.A.
                        if (hotCell.N == e.ColumnIndex && hotCell.O == e.RowIndex)
                        {
                            // Control.MouseButtons is read at paint time, so the pressed look
                            // relies on OnCellMouseDown and OnCellMouseUp invalidating the header.
                            if ((Control.MouseButtons & System.Windows.Forms.MouseButtons.Left) != 0)
                            {
                                skin.GF(buffer, DJ.H(e.CellBounds), KL.C);
                            }
                            else
                            {
                                skin.GF(buffer, DJ.H(e.CellBounds), KL.B);
                            }
                        }
                        else
                        {
                            if ((e.State & DataGridViewElementStates.Selected) != 0)
                            {
                                skin.GF(buffer, DJ.H(e.CellBounds), KL.C);
                            }
                            else
                            {
                                skin.GF(buffer, DJ.H(e.CellBounds), KL.A);
                            }
                        }

                        buffer.Z(hdc);
                        e.Graphics.ReleaseHdc(hdc);
                        // PaintContent draws the cell's content over the skinned background, and
                        // Handled = true stops the grid from painting that cell again.
                        e.PaintContent(e.CellBounds);
                        e.Handled = true;
                        // Zeroing hdc marks it released, so the catch block will not release it a
                        // second time.
                        hdc = IntPtr.Zero;
                    }
                    else
                    {
                        e.Graphics.ReleaseHdc(hdc);
                        hdc = IntPtr.Zero;
                    }
                }
            }
            catch
            {
                // On any exception, a still-held HDC is handed back and Handled is reset, so the
                // grid paints the cell its default way.
                if (buffer != null && hdc != IntPtr.Zero)
                {
                    buffer.Z(hdc);
                }
                if (hdc != IntPtr.Zero)
                {
                    e.Graphics.ReleaseHdc(hdc);
                }
                e.Handled = false;
            }
        }

        private void OnCellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (e == null)
            {
                return;
            }
            // A header becomes hot and is invalidated so it repaints with the hover state;
            // entering a data cell only clears hotCell.
            if (e.RowIndex < 0 || e.ColumnIndex < 0)
            {
                hotCell = new EJ(e.ColumnIndex, e.RowIndex);
                grid.InvalidateCell(e.ColumnIndex, e.RowIndex);
                return;
            }
            hotCell = global::A.EJ.J;
        }

        private void OnCellMouseLeave(object sender, DataGridViewCellEventArgs e)
        {
            if (e == null)
            {
                return;
            }
            if (e.RowIndex < 0 || e.ColumnIndex < 0)
            {
                // InvalidateCell only schedules a repaint, so by the time the header paints,
                // hotCell has been reset below and the header draws without hover.
                grid.InvalidateCell(e.ColumnIndex, e.RowIndex);
            }
            hotCell = global::A.EJ.J;
        }

        private void OnCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e == null)
            {
                return;
            }
            // Only column headers (negative row index) are invalidated, so their pressed look
            // follows the button going down.
            if (e.RowIndex < 0)
            {
                grid.InvalidateCell(e.ColumnIndex, e.RowIndex);
            }
        }

        private void OnCellMouseUp(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e == null)
            {
                return;
            }
            // Same rule as OnCellMouseDown, so the column header drops its pressed look when the
            // button is released.
            if (e.RowIndex < 0)
            {
                grid.InvalidateCell(e.ColumnIndex, e.RowIndex);
            }
        }

        //////////////////////////////////////////////////////////////////////

        private void ApplySkinColors()
        {
            // When skin.TB holds, each saved color that is a system color is swapped for the
            // skin's color for that KnownColor via D.JB(...).V(); custom colors stay. An exception
            // stops the remaining assignments, but those already made are kept.
            if (skin.TB)
            {
                try
                {
                    if (originalColors[0].IsSystemColor)
                    {
                        grid.BackgroundColor = ((D)skin).JB(originalColors[0].ToKnownColor()).V();
                    }
                    if (originalColors[1].IsSystemColor)
                    {
                        grid.GridColor = ((D)skin).JB(originalColors[1].ToKnownColor()).V();
                    }
                    if (originalColors[2].IsSystemColor)
                    {
                        grid.DefaultCellStyle.BackColor = ((D)skin).JB(originalColors[2].ToKnownColor()).V();
                    }
                    if (originalColors[3].IsSystemColor)
                    {
                        grid.DefaultCellStyle.ForeColor = ((D)skin).JB(originalColors[3].ToKnownColor()).V();
                    }
                    if (originalColors[4].IsSystemColor)
                    {
                        grid.DefaultCellStyle.SelectionBackColor = ((D)skin).JB(originalColors[4].ToKnownColor()).V();
                    }
                    if (originalColors[5].IsSystemColor)
                    {
                        grid.DefaultCellStyle.SelectionForeColor = ((D)skin).JB(originalColors[5].ToKnownColor()).V();
                    }
                    if (originalColors[6].IsSystemColor)
                    {
                        grid.RowHeadersDefaultCellStyle.BackColor = ((D)skin).JB(originalColors[6].ToKnownColor()).V();
                    }
                    if (originalColors[7].IsSystemColor)
                    {
                        grid.RowHeadersDefaultCellStyle.ForeColor = ((D)skin).JB(originalColors[7].ToKnownColor()).V();
                    }
                    if (originalColors[8].IsSystemColor)
                    {
                        grid.RowHeadersDefaultCellStyle.SelectionBackColor = ((D)skin).JB(originalColors[8].ToKnownColor()).V();
                    }
                    if (originalColors[9].IsSystemColor)
                    {
                        grid.RowHeadersDefaultCellStyle.SelectionForeColor = ((D)skin).JB(originalColors[9].ToKnownColor()).V();
                    }
                    if (originalColors[10].IsSystemColor)
                    {
                        grid.ColumnHeadersDefaultCellStyle.BackColor = ((D)skin).JB(originalColors[10].ToKnownColor()).V();
                    }
                    if (originalColors[11].IsSystemColor)
                    {
                        grid.ColumnHeadersDefaultCellStyle.ForeColor = ((D)skin).JB(originalColors[11].ToKnownColor()).V();
                    }
                    if (originalColors[12].IsSystemColor)
                    {
                        grid.ColumnHeadersDefaultCellStyle.SelectionBackColor = ((D)skin).JB(originalColors[12].ToKnownColor()).V();
                    }
                    if (originalColors[13].IsSystemColor)
                    {
                        grid.ColumnHeadersDefaultCellStyle.SelectionForeColor = ((D)skin).JB(originalColors[13].ToKnownColor()).V();
                    }
                }
                catch
                {
                }
            }
            else
            {
                // Without skin.TB only fore colors change: cell text moves from ControlText to
                // WindowText, and header text from WindowText to ControlText.
                Color cellForeColor = grid.DefaultCellStyle.ForeColor;
                if (cellForeColor.ToKnownColor() == KnownColor.ControlText)
                {
                    grid.DefaultCellStyle.ForeColor = SystemColors.WindowText;
                }
                Color columnHeaderForeColor = grid.ColumnHeadersDefaultCellStyle.ForeColor;
                if (columnHeaderForeColor.ToKnownColor() == KnownColor.WindowText)
                {
                    grid.ColumnHeadersDefaultCellStyle.ForeColor = SystemColors.ControlText;
                }
                if (grid.RowHeadersDefaultCellStyle.ForeColor.ToKnownColor() == KnownColor.WindowText)
                {
                    grid.RowHeadersDefaultCellStyle.ForeColor = SystemColors.ControlText;
                }
            }
        }

        private void RestoreColors()
        {
            // Writes all fourteen snapshot colors back, custom ones included, in snapshot order;
            // an exception keeps whatever was already restored.
            if (skin.TB)
            {
                try
                {
                    grid.BackgroundColor = originalColors[0];
                    grid.GridColor = originalColors[1];
                    grid.DefaultCellStyle.BackColor = originalColors[2];
                    grid.DefaultCellStyle.ForeColor = originalColors[3];
                    grid.DefaultCellStyle.SelectionBackColor = originalColors[4];
                    grid.DefaultCellStyle.SelectionForeColor = originalColors[5];
                    grid.RowHeadersDefaultCellStyle.BackColor = originalColors[6];
                    grid.RowHeadersDefaultCellStyle.ForeColor = originalColors[7];
                    grid.RowHeadersDefaultCellStyle.SelectionBackColor = originalColors[8];
                    grid.RowHeadersDefaultCellStyle.SelectionForeColor = originalColors[9];
                    grid.ColumnHeadersDefaultCellStyle.BackColor = originalColors[10];
                    grid.ColumnHeadersDefaultCellStyle.ForeColor = originalColors[11];
                    grid.ColumnHeadersDefaultCellStyle.SelectionBackColor = originalColors[12];
                    grid.ColumnHeadersDefaultCellStyle.SelectionForeColor = originalColors[13];
                }
                catch
                {
                }
            }
            else
            {
                // Reverses the swaps ApplySkinColors makes without skin.TB; a fore color that is
                // neither of the two system colors is left alone.
                Color cellForeColor = grid.DefaultCellStyle.ForeColor;
                if (cellForeColor.ToKnownColor() == KnownColor.WindowText)
                {
                    grid.DefaultCellStyle.ForeColor = SystemColors.ControlText;
                }
                Color columnHeaderForeColor = grid.ColumnHeadersDefaultCellStyle.ForeColor;
                if (columnHeaderForeColor.ToKnownColor() == KnownColor.ControlText)
                {
                    grid.ColumnHeadersDefaultCellStyle.ForeColor = SystemColors.WindowText;
                }
                if (grid.RowHeadersDefaultCellStyle.ForeColor.ToKnownColor() == KnownColor.ControlText)
                {
                    grid.RowHeadersDefaultCellStyle.ForeColor = SystemColors.WindowText;
                }
            }
        }
    }
}
