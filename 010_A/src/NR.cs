/*
 * Returns the seconds component, zero to fifty-nine, of a DateTime.
 */
namespace A;
using System.Windows.Forms;
internal sealed class NR
{
	internal static readonly NR uc = new NR();
	internal static int A(ref System.DateTime time) => time.Second;
}
