/*
 * Builds a string from a slice of a character array, given its start and length.
 */
namespace A;
using System.Windows.Forms;
internal sealed class RQ
{
	internal static readonly RQ vh = new RQ();
	internal static string A(char[] chars, int start, int length) => new string(chars, start, length);
}
