/*
 * Converts value to destinationType through a new ExpandableObjectConverter's ConvertTo, with the
 * given context and culture; any converter exception propagates to the caller.
 */
namespace A
{
    internal sealed class IT
    {
        internal static readonly IT sq;
        internal static object A(object converter, System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, System.Type destinationType) => new System.ComponentModel.ExpandableObjectConverter().ConvertTo(context, culture, value, destinationType);
    }
}
