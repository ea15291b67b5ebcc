/*
 * Rounds a double to the nearest integer, taking halves to even, so 2.5 gives 2.
 */
namespace A;
internal sealed class SU
{
	internal static readonly SU vt = new SU();
	internal static double A(double value) => System.Math.Round(value);
}
