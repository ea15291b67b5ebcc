/*
 * Creates a LicenseException for the given type, instance and message, returning it without
 * throwing.
 */
namespace A
{
    internal sealed class DR
    {
        internal static readonly DR ra;
        internal static System.Exception A(System.Type type, object instance, string message) => new System.ComponentModel.LicenseException(type, instance, message);
    }
}
