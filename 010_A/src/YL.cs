/*
 * Nineteen-member enumeration, values A through S numbered zero to eighteen.
 */
namespace A;
internal enum YL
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
	L,
	M,
	N,
	O,
	P,
	Q,
	R,
	S
}
