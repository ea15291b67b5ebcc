/*
 * Compares two strings under the caller's StringComparison; two nulls compare equal, and null
 * never equals non-null.
 */
namespace A
{
    internal sealed class CP
    {
        protected internal static readonly CP qq;
        internal static bool A(string first, string second, System.StringComparison comparison) => string.Equals(first, second, comparison);
    }
}
