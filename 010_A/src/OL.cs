/*
 * Five-member enumeration, values A through E numbered zero to four.
 */
namespace A;
internal enum OL
{
	A,
	B,
	C,
	D,
	E
}
