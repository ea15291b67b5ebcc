/*
 * Returns the unmanaged size, in bytes, of a type via Marshal.SizeOf.
 */
namespace A;
using System.Windows.Forms;
internal sealed class VQ
{
	internal static readonly VQ wm = new VQ();
	internal static int A(System.Type type) => System.Runtime.InteropServices.Marshal.SizeOf(type);
}
