/*
 * Reads the Left value from a Margins passed by reference.
 */
namespace A;
internal sealed class NT
{
	internal static readonly NT ue = new NT();
	internal static int A(ref TelsaNex.Drawing.Margins margins) => margins.Left;
}
