/*
 * Interface exposing a string K and read-only members typed NI, JD and LD.
 */
namespace A
{
    internal interface A
    {
        string K { get; }
        NI L { get; }
        JD M { get; }
        LD N { get; }
    }
}
