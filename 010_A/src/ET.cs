/*
 * Reads the list separator string from a culture's TextInfo.
 */
namespace A
{
    internal sealed class ET
    {
        protected internal static readonly ET rk;
        internal static string A(System.Globalization.TextInfo info) => info.ListSeparator;
    }
}
