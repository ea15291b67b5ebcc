/*
 * Flushes any buffered data in the given stream to its underlying device.
 */
namespace A
{
    internal sealed class EQ
    {
        protected internal static readonly EQ rh;
        internal static void A(System.IO.Stream stream) => stream.Flush();
    }
}
