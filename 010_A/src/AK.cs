/*
 * Enum with three members, A, B and C, valued 0 through 2.
 */
namespace A
{
    internal enum AK
    {
        A = 0,
        B = 1,
        C = 2
    }
}
