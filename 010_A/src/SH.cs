/*
 * Declares a single read-only property, KL, of type ZI.
 */
namespace A;
internal interface SH
{
	ZI KL { get; }
}
