/*
 * Concatenates two strings, treating a null argument as empty.
 */
namespace A;
using System.Windows.Forms;
internal sealed class WP
{
	internal static readonly WP ws = new WP();
	internal static string A(string first, string second) => string.Concat(first, second);
}
