/*
 * Removes leading and trailing white space from a string via Trim.
 */
namespace A;
using System.Windows.Forms;
internal sealed class QP
{
	protected internal static readonly QP uy = new QP();
	internal static string A(string text) => text.Trim();
}
