/*
 * Returns the application domain in which the current thread runs.
 */
namespace A;
internal sealed class SV
{
	internal static readonly SV vu = new SV();
	internal static System.AppDomain A() => System.AppDomain.CurrentDomain;
}
