/*
 * Six-member enumeration, values A through F numbered zero to five.
 */
namespace A;
internal enum MK
{
	A,
	B,
	C,
	D,
	E,
	F
}
