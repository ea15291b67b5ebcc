/*
 * Appends an item to an ArrayList and returns the index it gets.
 */
namespace A;
using System.Windows.Forms;
internal sealed class TP
{
	protected internal static readonly TP vw = new TP();
	internal static int A(System.Collections.ArrayList list, object item) => list.Add(item);
}
