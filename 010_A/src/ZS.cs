/*
 * Reports whether a new ExpandableObjectConverter can convert to the given destination type in the
 * given context.
 */
namespace A;
using TelsaNex.Drawing;
using System.Windows.Forms;
internal sealed class ZS
{
	internal static readonly ZS xt = new ZS();
	internal static bool A(object converter, System.ComponentModel.ITypeDescriptorContext context, System.Type destinationType) => new System.ComponentModel.ExpandableObjectConverter().CanConvertTo(context, destinationType);
}
