/*
 * Creates a QJ from a Size, optionally also taking DJ bounds.
 */
using System.Drawing;

namespace A
{
    internal interface KG
    {
        QJ A(Size size);
        QJ A(Size size, DJ bounds);
    }
}
