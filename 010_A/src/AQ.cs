/*
 * Returns Encoding.Default, the platform's default text encoding, on each call.
 */
namespace A
{
    internal sealed class AQ
    {
        internal static readonly AQ qb;
        internal static System.Text.Encoding A() => System.Text.Encoding.Default;
    }
}
