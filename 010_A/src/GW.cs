/*
 * Loads an assembly from a raw image byte array.
 */
namespace A
{
    internal sealed class GW
    {
        internal static readonly GW sd;
        internal static System.Reflection.Assembly A(byte[] image) => System.Reflection.Assembly.Load(image);
    }
}
