/*
 * Creates, or opens if it exists, a writable registry subkey at the path.
 */
namespace A;
using System.Windows.Forms;
internal sealed class SR
{
	protected internal static readonly SR vq = new SR();
	internal static Microsoft.Win32.RegistryKey A(Microsoft.Win32.RegistryKey key, string path) => key.CreateSubKey(path);
}
