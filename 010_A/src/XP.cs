/*
 * Extracts a substring of the given length starting at a zero-based index.
 */
namespace A;
using System.Windows.Forms;
internal sealed class XP
{
	protected internal static readonly XP xa = new XP();
	internal static string A(string text, int start, int length) => text.Substring(start, length);
}
