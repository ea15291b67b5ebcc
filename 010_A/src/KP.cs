/*
 * Tests whether a file exists; null, empty or invalid paths return false.
 */
namespace A
{
    internal sealed class KP
    {
        internal static readonly KP tc;
        internal static bool A(string path) => System.IO.File.Exists(path);
    }
}
