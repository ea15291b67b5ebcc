/*
 * Opens a named manifest resource stream from the assembly; returns null when no resource has that
 * name.
 */
namespace A
{
    internal sealed class FR
    {
        protected internal static readonly FR rq;
        internal static System.IO.Stream A(System.Reflection.Assembly assembly, string name) => assembly.GetManifestResourceStream(name);
    }
}
