/*
 * Loads an assembly from a file path using Assembly.LoadFrom.
 */
namespace A
{
    internal sealed class FW
    {
        internal static readonly FW rv;
        internal static System.Reflection.Assembly A(string path) => System.Reflection.Assembly.LoadFrom(path);
    }
}
