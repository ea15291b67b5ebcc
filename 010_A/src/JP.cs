/*
 * Formats one argument into a composite format string through string.Format.
 */
namespace A
{
    internal sealed class JP
    {
        internal static readonly JP su;
        internal static string A(string format, object arg) => string.Format(format, arg);
    }
}
