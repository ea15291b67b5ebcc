/*
 * Returns the TypeDescriptor converter registered for the given type, looked up on each call.
 */
namespace A
{
    internal sealed class CT
    {
        internal static readonly CT qu;
        internal static System.ComponentModel.TypeConverter A(System.Type type) => System.ComponentModel.TypeDescriptor.GetConverter(type);
    }
}
