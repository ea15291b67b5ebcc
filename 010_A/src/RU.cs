/*
 * Returns the larger of two integers via Math.Max.
 */
namespace A;
using System.Windows.Forms;
internal sealed class RU
{
	internal static readonly RU vl = new RU();
	internal static int A(int first, int second) => System.Math.Max(first, second);
}
