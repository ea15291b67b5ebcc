/*
 * Returns the file path from which an assembly was loaded.
 */
namespace A;
using System.Windows.Forms;
internal sealed class ZV
{
	protected internal static readonly ZV xw = new ZV();
	internal static string A(System.Reflection.Assembly assembly) => assembly.Location;
}
