/*
 * Splits a string at each occurrence of any given separator character.
 */
namespace A;
using System.Windows.Forms;
internal sealed class QQ
{
	protected internal static readonly QQ uz = new QQ();
	internal static string[] A(string text, char[] separators) => text.Split(separators);
}
