/*
 * Returns the requested assembly name carried by an assembly resolve event.
 */
namespace A
{
    internal sealed class IW
    {
        protected internal static readonly IW st;
        internal static string A(System.ResolveEventArgs e) => e.Name;
    }
}
