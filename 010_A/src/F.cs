/*
 * Extends D with drawing for GH styles, ZJ parts in DL states, GK states, a bounds-only FC
 * overload, and two int properties.
 */
using System;

namespace A
{
    internal interface F : D
    {
        void VB(QJ graphics, DJ bounds, GH style);
        void DC(QJ graphics, DJ bounds, ZJ part, DL state);
        void EC(QJ graphics, DJ bounds, ZJ part, DL state);
        void FC(QJ graphics, DJ bounds, GK state);
        void FC(QJ graphics, DJ bounds);
        int GC { get; }
        int HC { get; }
    }
}
