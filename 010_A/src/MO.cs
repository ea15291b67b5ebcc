using System.IO;

namespace A
{
    /// <summary>
    /// Reads a stream to its end (the embedded assemblies of a skin package).
    /// </summary>
    internal static class MO
    {
        internal static byte[] A(Stream stream)
        {
            using (MemoryStream buffer = new MemoryStream())
            {
                stream.CopyTo(buffer);
                return buffer.ToArray();
            }
        }
    }
}
