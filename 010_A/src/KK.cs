/*
 * Enum with a single member A, equal to zero.
 */
namespace A
{
    internal enum KK
    {
        A = 0
    }
}
