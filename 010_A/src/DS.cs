/*
 * Sealed class whose only member is a static readonly field of its own type.
 */
namespace A
{
    internal sealed class DS
    {
        internal static readonly DS rb;
    }
}
