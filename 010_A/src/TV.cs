/*
 * Stores a value under a key in a Hashtable, adding it or replacing the existing entry.
 */
namespace A;
using System.Windows.Forms;
internal sealed class TV
{
	protected internal static readonly TV wc = new TV();
	internal static void A(System.Collections.Hashtable table, object key, object value) => table[key] = value;
}
