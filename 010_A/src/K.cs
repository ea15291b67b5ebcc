/*
 * Disposable interface with an EventHandler P, three void calls, a settable object GJ, six
 * read-only bools, a settable bool MJ, an IntPtr OJ and a WinForms Control PJ.
 */
using System;
using System.Windows.Forms;

namespace A
{
    internal interface K : IDisposable
    {
        event EventHandler P;
        void DJ(bool value);
        void EJ();
        void FJ();
        object GJ { get; set; }
        bool HJ { get; }
        bool IJ { get; }
        bool JJ { get; }
        bool KJ { get; }
        bool LJ { get; }
        bool MJ { get; set; }
        bool NJ { get; }
        IntPtr OJ { get; }
        Control PJ { get; }
    }
}
