/*
 * Parses an enum name into a value of the given type, optionally ignoring case.
 */
namespace A;
using TelsaNex.Drawing;
internal sealed class PP
{
	internal static readonly PP uq = new PP();
	internal static object A(System.Type type, string text, bool ignoreCase) => System.Enum.Parse(type, text, ignoreCase);
}
