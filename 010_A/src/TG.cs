/*
 * Six-member enumeration, values A through F numbered zero to five.
 */
namespace A;
internal enum TG
{
	A,
	B,
	C,
	D,
	E,
	F
}
