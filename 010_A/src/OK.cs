/*
 * Five-member enumeration, values A through E numbered zero to four.
 */
namespace A;
internal enum OK
{
	A,
	B,
	C,
	D,
	E
}
