/*
 * Creates the directory and any missing parents; an existing directory is left as is.
 */
namespace A
{
    internal sealed class EW
    {
        internal static readonly EW rn;
        internal static System.IO.DirectoryInfo A(string path) => System.IO.Directory.CreateDirectory(path);
    }
}
