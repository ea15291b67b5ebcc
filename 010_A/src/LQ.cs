/*
 * Creates a new empty MemoryStream that can grow as data is written.
 */
namespace A
{
    internal sealed class LQ
    {
        internal static readonly LQ tl;
        internal static System.IO.MemoryStream A() => new System.IO.MemoryStream();
    }
}
