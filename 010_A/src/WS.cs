/*
 * Tests whether two object references point to the same instance.
 */
namespace A;
using System.Windows.Forms;
internal sealed class WS
{
	internal static readonly WS wv = new WS();
	internal static bool A(object first, object second) => object.ReferenceEquals(first, second);
}
