/*
 * Flushes the pending changes of a registry key to storage.
 */
namespace A;
using System.Windows.Forms;
internal sealed class QR
{
	protected internal static readonly QR va = new QR();
	internal static void A(Microsoft.Win32.RegistryKey key) => key.Flush();
}
