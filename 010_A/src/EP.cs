/*
 * Lowercases text using invariant culture rules, independent of the current culture.
 */
namespace A
{
    internal sealed class EP
    {
        protected internal static readonly EP rg;
        internal static string A(string text) => text.ToLowerInvariant();
    }
}
