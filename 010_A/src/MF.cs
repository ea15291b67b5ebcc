/*
 * Skins a DataGrid by recoloring it rather than drawing it. Its fourteen constructor-time colors
 * are kept in originalColors. Colors that were system colors are replaced with the theme's
 * versions on attach and theme change, and all fourteen are written back on detach. Painting stays
 * with the control, with an MI mode switched on around it when theme.QB holds. S.BK and S.CK let
 * other code apply or restore the colors directly.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using A;
namespace A
{
	internal sealed class MF : L, S
	{
		private System.Windows.Forms.DataGrid grid;

		private EF theme;

		/// <summary>
		/// Indexes 0–13 follow the constructor's order. RestoreColors writes these constructor-time
		/// values back.
		/// </summary>
		private System.Drawing.Color[] originalColors;

		public override object GJ
		{
			get
			{
				return theme;
			}
			set
			{
				// theme is set first because base.GJ may call UJ or FJ, and both reach
				// ApplyThemeColors through theme.
				theme = (EF)value;
				base.GJ = value;
			}
		}

		public override bool LJ
		{
			get
			{
				return true;
			}
		}

		public MF(System.Windows.Forms.DataGrid A)
			: base(A)
		{
			grid = A;
			originalColors = new System.Drawing.Color[14];
			originalColors[0] = grid.AlternatingBackColor;
			originalColors[1] = grid.BackColor;
			originalColors[2] = grid.BackgroundColor;
			originalColors[3] = grid.CaptionBackColor;
			originalColors[4] = grid.CaptionForeColor;
			originalColors[5] = grid.ForeColor;
			originalColors[6] = grid.GridLineColor;
			originalColors[7] = grid.HeaderBackColor;
			originalColors[8] = grid.HeaderForeColor;
			originalColors[9] = grid.LinkColor;
			originalColors[10] = grid.ParentRowsBackColor;
			originalColors[11] = grid.ParentRowsForeColor;
			originalColors[12] = grid.SelectionBackColor;
			originalColors[13] = grid.SelectionForeColor;
		}

		protected override void QJ(ref System.Windows.Forms.Message m)
		{
			int msg = m.Msg;
			if (msg == 15)
			{
				OnPaint(ref m);
			}
			else
			{
				PL(ref m);
			}
		}

		private void OnPaint(ref System.Windows.Forms.Message m)
		{
			if (!theme.QB)
			{
				PL(ref m);
				return;
			}
			// If MI.Z throws, previous is still AI.A, and the finally block restores that.
			// Otherwise the earlier mode comes back even if the control's painting throws.
			AI previous = AI.A;
			try
			{
				previous = MI.Z(AI.CB, true);
				PL(ref m);
			}
			finally
			{
				MI.AB(previous);
			}
		}

		public override void FJ()
		{
			base.FJ();
			// Recolors only while HJ holds.
			if (HJ)
			{
				ApplyThemeColors();
			}
		}

		void S.BK()
		{
			ApplyThemeColors();
		}

		void S.CK()
		{
			RestoreColors();
		}

		protected override void RJ(bool disposing)
		{
			if (disposing && !KJ)
			{
				grid = null;
				theme = null;
				originalColors = null;
			}
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle)
		{
			base.UJ(handle);
			// MI.X here is paired with MI.Y in VJ. Invalidate(true) repaints the grid's children
			// too.
			MI.X(this);
			ApplyThemeColors();
			grid.Invalidate(true);
		}

		protected override void VJ(IntPtr handle)
		{
			base.VJ(handle);
			MI.Y(this);
			RestoreColors();
			grid.Invalidate(true);
		}

		private void ApplyThemeColors()
		{
			// theme.TB gates both applying and restoring.
			if (!theme.TB)
			{
				return;
			}
			// Only colors that were system colors at construction change, each to the theme's
			// color for the same known color. Example: a BackColor of Window becomes
			// JB(Window).V(). The selection colors use Highlight and HighlightText. An exception
			// stops the remaining assignments, keeping those already made.
			try
			{
				if (originalColors[0].IsSystemColor)
				{
					grid.AlternatingBackColor = ((D)theme).JB(originalColors[0].ToKnownColor()).V();
				}
				if (originalColors[1].IsSystemColor)
				{
					grid.BackColor = ((D)theme).JB(originalColors[1].ToKnownColor()).V();
				}
				if (originalColors[2].IsSystemColor)
				{
					grid.BackgroundColor = ((D)theme).JB(originalColors[2].ToKnownColor()).V();
				}
				if (originalColors[3].IsSystemColor)
				{
					grid.CaptionBackColor = ((D)theme).JB(originalColors[3].ToKnownColor()).V();
				}
				if (originalColors[4].IsSystemColor)
				{
					grid.CaptionForeColor = ((D)theme).JB(originalColors[4].ToKnownColor()).V();
				}
				if (originalColors[5].IsSystemColor)
				{
					grid.ForeColor = ((D)theme).JB(originalColors[5].ToKnownColor()).V();
				}
				if (originalColors[6].IsSystemColor)
				{
					grid.GridLineColor = ((D)theme).JB(originalColors[6].ToKnownColor()).V();
				}
				if (originalColors[7].IsSystemColor)
				{
					grid.HeaderBackColor = ((D)theme).JB(originalColors[7].ToKnownColor()).V();
				}
				if (originalColors[8].IsSystemColor)
				{
					grid.HeaderForeColor = ((D)theme).JB(originalColors[8].ToKnownColor()).V();
				}
				if (originalColors[9].IsSystemColor)
				{
					grid.LinkColor = ((D)theme).JB(originalColors[9].ToKnownColor()).V();
				}
				if (originalColors[10].IsSystemColor)
				{
					grid.ParentRowsBackColor = ((D)theme).JB(originalColors[10].ToKnownColor()).V();
				}
				if (originalColors[11].IsSystemColor)
				{
					grid.ParentRowsForeColor = ((D)theme).JB(originalColors[11].ToKnownColor()).V();
				}
				if (originalColors[12].IsSystemColor)
				{
					grid.SelectionBackColor = ((D)theme).JB(KnownColor.Highlight).V();
				}
				if (originalColors[13].IsSystemColor)
				{
					grid.SelectionForeColor = ((D)theme).JB(KnownColor.HighlightText).V();
				}
			}
			catch
			{
			}
		}

		private void RestoreColors()
		{
			if (!theme.TB)
			{
				return;
			}
			try
			{
				// All fourteen colors are written back, including those never replaced.
				grid.AlternatingBackColor = originalColors[0];
				grid.BackColor = originalColors[1];
				grid.BackgroundColor = originalColors[2];
				grid.CaptionBackColor = originalColors[3];
				grid.CaptionForeColor = originalColors[4];
				grid.ForeColor = originalColors[5];
				grid.GridLineColor = originalColors[6];
				grid.HeaderBackColor = originalColors[7];
				grid.HeaderForeColor = originalColors[8];
				grid.LinkColor = originalColors[9];
				grid.ParentRowsBackColor = originalColors[10];
				grid.ParentRowsForeColor = originalColors[11];
				grid.SelectionBackColor = originalColors[12];
				grid.SelectionForeColor = originalColors[13];
			}
			catch
			{
			}
		}
	}
}
