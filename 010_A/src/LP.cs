/*
 * Copies an ArrayList into a typed array of the given element type.
 */
namespace A
{
    internal sealed class LP
    {
        protected internal static readonly LP tk;
        internal static System.Array A(System.Collections.ArrayList list, System.Type type) => list.ToArray(type);
    }
}
