/*
 * Formats two arguments into a string, so "{0}-{1}" with 3 and 4 gives "3-4".
 */
namespace A;
using System.Windows.Forms;
internal sealed class WQ
{
	internal static readonly WQ wt = new WQ();
	internal static string A(string format, object arg0, object arg1) => string.Format(format, arg0, arg1);
}
