/*
 * Reads the Top value from a Margins passed by reference.
 */
namespace A;
internal sealed class MT
{
	internal static readonly MT tw = new MT();
	internal static int A(ref TelsaNex.Drawing.Margins margins) => margins.Top;
}
