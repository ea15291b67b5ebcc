/*
 * Returns the directory part of a path, so C:\a\b.txt gives C:\a.
 */
namespace A;
using System.Windows.Forms;
internal sealed class YV
{
	internal static readonly YV xo = new YV();
	internal static string A(string path) => System.IO.Path.GetDirectoryName(path);
}
