/*
 * Converts value through a new ExpandableObjectConverter's ConvertFrom, passing the given context
 * and culture; exceptions propagate.
 */
namespace A
{
    internal sealed class HT
    {
        internal static readonly HT si;
        internal static object A(object converter, System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value) => new System.ComponentModel.ExpandableObjectConverter().ConvertFrom(context, culture, value);
    }
}
