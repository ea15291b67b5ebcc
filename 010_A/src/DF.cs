/*
 * Extends D with a call drawing at x, y on a handle and context, a flag, two TI colors and a
 * ToolStripRenderer.
 */
using System;
using System.Windows.Forms;

namespace A
{
    internal interface DF : D
    {
        void RC(IntPtr handle, IntPtr hdc, int x, int y, DJ bounds);
        bool PD { get; }
        TI DF { get; }
        TI EF { get; }
        ToolStripRenderer FF { get; }
    }
}
