/*
 * Returns the address of the object held by a pinned GCHandle.
 */
namespace A;
using System.Windows.Forms;
internal sealed class VT
{
	internal static readonly VT wp = new VT();
	internal static System.IntPtr A(ref System.Runtime.InteropServices.GCHandle handle) => handle.AddrOfPinnedObject();
}
