/*
 * Looks up the value stored under a string key in a dictionary.
 */
namespace A;
using System.Windows.Forms;
internal sealed class TT
{
	protected internal static readonly TT wa = new TT();
	internal static object A(System.Collections.IDictionary values, string key) => values[key];
}
