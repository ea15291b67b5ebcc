/*
 * Two-member enumeration, with A as zero and B as one.
 */
namespace A;
internal enum XK
{
	A,
	B
}
