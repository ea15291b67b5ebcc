/*
 * Converts a value to its string form through the given TypeConverter, passing along the supplied
 * descriptor context and culture.
 */
namespace A;
using System.Windows.Forms;
internal sealed class QT
{
	protected internal static readonly QT vc = new QT();
	internal static string A(System.ComponentModel.TypeConverter converter, System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value) => converter.ConvertToString(context, culture, value);
}
