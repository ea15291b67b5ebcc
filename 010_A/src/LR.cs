/*
 * Returns a type's full name, including its namespace.
 */
namespace A
{
    internal sealed class LR
    {
        protected internal static readonly LR tm;
        internal static string A(System.Type type) => type.FullName;
    }
}
