/*
 * Returns the system height, in pixels, of a vertical scroll bar arrow.
 */
namespace A;
internal sealed class QU
{
	internal static readonly QU vd = new QU();
	internal static int A() => System.Windows.Forms.SystemInformation.VerticalScrollBarArrowHeight;
}
