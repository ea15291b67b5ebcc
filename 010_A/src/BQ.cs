/*
 * Wraps the given byte array in a new, non-resizable MemoryStream.
 */
namespace A
{
    internal sealed class BQ
    {
        internal static readonly BQ qj;
        internal static System.IO.MemoryStream A(byte[] data) => new System.IO.MemoryStream(data);
    }
}
