/*
 * Ordinal, case-sensitive string equality through string.Equals; two nulls compare equal.
 */
namespace A
{
    internal sealed class DP
    {
        internal static readonly DP qy;
        internal static bool A(string first, string second) => string.Equals(first, second);
    }
}
