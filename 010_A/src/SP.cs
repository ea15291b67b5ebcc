/*
 * Finds the first index of a character in a string, or -1 when absent.
 */
namespace A;
using System.Windows.Forms;
internal sealed class SP
{
	protected internal static readonly SP vo = new SP();
	internal static int A(string text, char value) => text.IndexOf(value);
}
