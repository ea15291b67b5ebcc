/*
 * Loads an assembly from image bytes together with its symbol bytes.
 */
namespace A
{
    internal sealed class HW
    {
        internal static readonly HW sl;
        internal static System.Reflection.Assembly A(byte[] image, byte[] symbols) => System.Reflection.Assembly.Load(image, symbols);
    }
}
