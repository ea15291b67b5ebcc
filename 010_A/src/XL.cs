/*
 * Six-member enumeration, values A through F numbered zero to five.
 */
namespace A;
internal enum XL
{
	A,
	B,
	C,
	D,
	E,
	F
}
