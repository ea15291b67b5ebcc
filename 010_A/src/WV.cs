/*
 * Lists the names of all resources embedded in an assembly's manifest.
 */
namespace A;
using System.Windows.Forms;
internal sealed class WV
{
	protected internal static readonly WV wy = new WV();
	internal static string[] A(System.Reflection.Assembly assembly) => assembly.GetManifestResourceNames();
}
