/*
 * Enum with five members, A through E, valued 0 through 4.
 */
namespace A
{
    internal enum IL
    {
        A = 0,
        B = 1,
        C = 2,
        D = 3,
        E = 4
    }
}
