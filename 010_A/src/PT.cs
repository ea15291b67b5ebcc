/*
 * Joins string parts, placing the separator between each adjacent pair.
 */
namespace A;
internal sealed class PT
{
	internal static readonly PT uu = new PT();
	internal static string A(string separator, string[] parts) => string.Join(separator, parts);
}
