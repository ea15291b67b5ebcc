/*
 * Joins two path segments, and a rooted second segment replaces the first.
 */
namespace A;
using TelsaNex.Drawing;
using System.Windows.Forms;
internal sealed class XV
{
	internal static readonly XV xg = new XV();
	internal static string A(string first, string second) => System.IO.Path.Combine(first, second);
}
