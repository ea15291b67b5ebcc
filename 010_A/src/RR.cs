/*
 * Deletes a named registry value, throwing on a missing name only when the flag is true.
 */
namespace A;
using System.Windows.Forms;
internal sealed class RR
{
	protected internal static readonly RR vi = new RR();
	internal static void A(Microsoft.Win32.RegistryKey key, string name, bool throwOnMissing) => key.DeleteValue(name, throwOnMissing);
}
