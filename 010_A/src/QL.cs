/*
 * Single-member enumeration whose only value, A, is zero.
 */
namespace A;
internal enum QL
{
	A
}
