/*
 * Closes a stream and releases its resources via Stream.Close.
 */
namespace A;
using System.Windows.Forms;
internal sealed class UV
{
	protected internal static readonly UV wk = new UV();
	internal static void A(System.IO.Stream stream) => stream.Close();
}
