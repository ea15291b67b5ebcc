/*
 * Reads a named registry value; returns null when no value has that name.
 */
namespace A
{
    internal sealed class IR
    {
        protected internal static readonly IR so;
        internal static object A(Microsoft.Win32.RegistryKey key, string name) => key.GetValue(name);
    }
}
