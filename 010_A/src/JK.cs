/*
 * Enum with four members, A through D, valued 0 through 3.
 */
namespace A
{
    internal enum JK
    {
        A = 0,
        B = 1,
        C = 2,
        D = 3
    }
}
