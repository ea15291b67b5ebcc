/*
 * Copies length bytes from the unmanaged memory at source into destination, starting at index
 * start.
 */
namespace A;
using System.Windows.Forms;
internal sealed class YQ
{
	internal static readonly YQ xj = new YQ();
	internal static void A(System.IntPtr source, byte[] destination, int start, int length) => System.Runtime.InteropServices.Marshal.Copy(source, destination, start, length);
}
