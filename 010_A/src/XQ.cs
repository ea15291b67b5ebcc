/*
 * Frees a GCHandle, after which the object it held can be collected.
 */
namespace A;
using System.Windows.Forms;
internal sealed class XQ
{
	internal static readonly XQ xb = new XQ();
	internal static void A(ref System.Runtime.InteropServices.GCHandle handle) => handle.Free();
}
