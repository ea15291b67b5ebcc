/*
 * Joins directory with name and extension; name and extension are concatenated as given, so "f"
 * and ".png" give "f.png".
 */
namespace A
{
    internal sealed class HQ
    {
        internal static readonly HQ sf;
        internal static string A(string directory, string name, string extension) => System.IO.Path.Combine(directory, name + extension);
    }
}
