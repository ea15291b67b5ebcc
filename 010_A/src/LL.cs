/*
 * Enum with two members, A and B, valued 0 and 1.
 */
namespace A
{
    internal enum LL
    {
        A = 0,
        B = 1
    }
}
