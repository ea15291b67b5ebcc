/*
 * Reads one line from a TextReader, giving null at end of input.
 */
namespace A;
using System.Windows.Forms;
internal sealed class OP
{
	protected internal static readonly OP ui = new OP();
	internal static string A(System.IO.TextReader reader) => reader.ReadLine();
}
