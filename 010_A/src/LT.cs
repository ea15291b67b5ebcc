/*
 * Returns the Right field of a Margins value passed by reference.
 */
namespace A
{
    internal sealed class LT
    {
        internal static readonly LT to;
        internal static int A(ref TelsaNex.Drawing.Margins margins) => margins.Right;
    }
}
