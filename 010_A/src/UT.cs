/*
 * Returns the smaller of two integers via Math.Min.
 */
namespace A;
internal sealed class UT
{
	internal static readonly UT wi = new UT();
	internal static int A(int first, int second) => System.Math.Min(first, second);
}
