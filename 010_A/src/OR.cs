/*
 * Returns the current local date and time from DateTime.Now.
 */
namespace A;
internal sealed class OR
{
	internal static readonly OR uk = new OR();
	internal static System.DateTime A() => System.DateTime.Now;
}
