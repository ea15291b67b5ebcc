/*
 * Returns a path's file name without its extension, so a.txt gives a.
 */
namespace A;
using System.Windows.Forms;
internal sealed class XO
{
	internal static readonly XO wz = new XO();
	internal static string A(string path) => System.IO.Path.GetFileNameWithoutExtension(path);
}
