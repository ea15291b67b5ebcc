/*
 * Turns text into an object through the given TypeConverter's ConvertFromString with context and
 * culture; exceptions from the converter propagate to the caller.
 */
namespace A
{
    internal sealed class BT
    {
        protected internal static readonly BT qm;
        internal static object A(System.ComponentModel.TypeConverter converter, System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, string text) => converter.ConvertFromString(context, culture, text);
    }
}
