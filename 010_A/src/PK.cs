/*
 * Twelve-member enumeration, values A through L numbered zero to eleven.
 */
namespace A;
internal enum PK
{
	A,
	B,
	C,
	D,
	E,
	F,
	G,
	H,
	I,
	J,
	K,
	L
}
