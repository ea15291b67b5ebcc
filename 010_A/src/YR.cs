/*
 * Holds just one static readonly instance, created during type initialization.
 */
namespace A;
using System.Windows.Forms;
internal sealed class YR
{
	internal static readonly YR xk = new YR();
}
