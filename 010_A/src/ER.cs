/*
 * Returns a new, distinct System.Object instance on every call.
 */
namespace A
{
    internal sealed class ER
    {
        internal static readonly ER ri;
        internal static object A() => new object();
    }
}
