/*
 * Writes a named value to a registry key, creating or overwriting that value.
 */
namespace A;
using System.Windows.Forms;
internal sealed class PR
{
	protected internal static readonly PR us = new PR();
	internal static void A(Microsoft.Win32.RegistryKey key, string name, object value) => key.SetValue(name, value);
}
