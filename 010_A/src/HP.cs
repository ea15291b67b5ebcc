/*
 * Compares two IntPtr values for equality of their raw values.
 */
namespace A
{
    internal sealed class HP
    {
        internal static readonly HP se;
        internal static bool A(System.IntPtr first, System.IntPtr second) => first == second;
    }
}
