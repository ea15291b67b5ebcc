/*
 * Enum with a single member A, equal to zero.
 */
namespace A
{
    internal enum FL
    {
        A = 0
    }
}
