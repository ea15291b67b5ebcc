/*
 * Creates a Win32Exception from a native error code and message, without throwing it.
 */
namespace A
{
    internal sealed class FP
    {
        internal static readonly FP ro;
        internal static System.Exception A(int error, string message) => new System.ComponentModel.Win32Exception(error, message);
    }
}
