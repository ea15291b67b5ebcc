/*
 * Returns true when two strings differ ordinally; two nulls count as equal.
 */
namespace A;
using System.Windows.Forms;
internal sealed class VP
{
	internal static readonly VP wl = new VP();
	internal static bool A(string first, string second) => !string.Equals(first, second);
}
