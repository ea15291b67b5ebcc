/*
 * Holds just one static readonly instance, created during type initialization.
 */
namespace A;
using System.Windows.Forms;
internal sealed class PQ
{
	internal static readonly PQ ur = new PQ();
}
