/*
 * Opens a registry subkey, writable if requested, and returns null when it does not exist.
 */
namespace A;
using System.Windows.Forms;
internal sealed class TR
{
	protected internal static readonly TR vy = new TR();
	internal static Microsoft.Win32.RegistryKey A(Microsoft.Win32.RegistryKey key, string path, bool writable) => key.OpenSubKey(path, writable);
}
