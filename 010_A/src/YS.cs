/*
 * Reports whether a new ExpandableObjectConverter can convert from the given source type in the
 * given context.
 */
namespace A;
using System.Windows.Forms;
internal sealed class YS
{
	internal static readonly YS xl = new YS();
	internal static bool A(object converter, System.ComponentModel.ITypeDescriptorContext context, System.Type sourceType) => new System.ComponentModel.ExpandableObjectConverter().CanConvertFrom(context, sourceType);
}
