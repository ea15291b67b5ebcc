/*
 * Enum with six members, A through F, valued 0 through 5.
 */
namespace A
{
    internal enum FH
    {
        A = 0,
        B = 1,
        C = 2,
        D = 3,
        E = 4,
        F = 5
    }
}
