/*
 * Creates a StreamReader that reads the given stream with the given text encoding.
 */
namespace A;
using System.Windows.Forms;
internal sealed class ZP
{
	internal static readonly ZP xq = new ZP();
	internal static System.IO.StreamReader A(System.IO.Stream stream, System.Text.Encoding encoding) => new System.IO.StreamReader(stream, encoding);
}
