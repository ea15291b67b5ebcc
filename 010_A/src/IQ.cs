/*
 * Copies a MemoryStream's full contents to a new byte array, whatever its position.
 */
namespace A
{
    internal sealed class IQ
    {
        protected internal static readonly IQ sn;
        internal static byte[] A(System.IO.MemoryStream stream) => stream.ToArray();
    }
}
