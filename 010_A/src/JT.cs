/*
 * Creates an InstanceDescriptor from a constructor and its argument array, returned as a plain
 * object.
 */
namespace A
{
    internal sealed class JT
    {
        internal static readonly JT sy;
        internal static object A(System.Reflection.ConstructorInfo ctor, object[] args) => new System.ComponentModel.Design.Serialization.InstanceDescriptor(ctor, args);
    }
}
