/*
 * Finds a public instance constructor matching the parameter types, else null.
 */
namespace A;
internal sealed class OT
{
	internal static readonly OT um = new OT();
	internal static System.Reflection.ConstructorInfo A(System.Type type, System.Type[] types) => type.GetConstructor(types);
}
