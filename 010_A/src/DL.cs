/*
 * Enum with four members, A through D, valued 0 through 3.
 */
namespace A
{
    internal enum DL
    {
        A = 0,
        B = 1,
        C = 2,
        D = 3
    }
}
