/*
 * Returns the current thread's culture, as used for formatting.
 */
namespace A
{
    internal sealed class GT
    {
        internal static readonly GT sa;
        internal static System.Globalization.CultureInfo A() => System.Globalization.CultureInfo.CurrentCulture;
    }
}
