/*
 * Allocates a GCHandle of the given type for an object; a Pinned handle keeps the object from
 * moving in memory.
 */
namespace A;
using System.Windows.Forms;
internal sealed class ZQ
{
	internal static readonly ZQ xr = new ZQ();
	internal static System.Runtime.InteropServices.GCHandle A(object value, System.Runtime.InteropServices.GCHandleType type) => System.Runtime.InteropServices.GCHandle.Alloc(value, type);
}
