/*
 * Reads the LicenseKey string from the given License instance.
 */
namespace A
{
    internal sealed class CR
    {
        protected internal static readonly CR qs;
        internal static string A(System.ComponentModel.License license) => license.LicenseKey;
    }
}
