/*
 * Replaces every occurrence of one character in a string with another.
 */
namespace A;
using System.Windows.Forms;
internal sealed class MQ
{
	protected internal static readonly MQ tt = new MQ();
	internal static string A(string text, char oldChar, char newChar) => text.Replace(oldChar, newChar);
}
