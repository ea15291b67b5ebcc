/*
 * Returns the number of UTF-16 characters in a string.
 */
namespace A;
using System.Windows.Forms;
internal sealed class YP
{
	protected internal static readonly YP xi = new YP();
	internal static int A(string text) => text.Length;
}
