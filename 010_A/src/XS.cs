namespace A;
using System.Windows.Forms;
/// <summary>
/// One shared instance, created when the type is first used; the class declares nothing else.
/// </summary>
internal sealed class XS
{
	internal static readonly XS xd = new XS();
	/// <summary>Hash of a boxed value from its instance fields, so equal values hash alike.</summary>
	internal static int A(object value)
	{
		int hash = 0;
		foreach (System.Reflection.FieldInfo field in value.GetType().GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic))
		{
			object fieldValue = field.GetValue(value);
			hash = (hash * 31) ^ (fieldValue == null ? 0 : fieldValue.GetHashCode());
		}
		return hash;
	}
}
