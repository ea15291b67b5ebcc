/*
 * Resolves a runtime type handle to its Type via Type.GetTypeFromHandle.
 */
namespace A;
using TelsaNex.Drawing;
internal sealed class MP
{
	internal static readonly MP ts = new MP();
	internal static System.Type A(System.RuntimeTypeHandle handle) => System.Type.GetTypeFromHandle(handle);
}
