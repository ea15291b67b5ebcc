/*
 * Single-member enumeration whose only value, A, is zero.
 */
namespace A;
internal enum TL
{
	A
}
