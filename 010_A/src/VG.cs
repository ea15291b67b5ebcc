/*
 * Six-member enumeration with explicit, non-sequential values: 0, 1, 7, 6, 4 and 18.
 */
namespace A;
internal enum VG
{
	A = 0,
	B = 1,
	C = 7,
	D = 6,
	E = 4,
	F = 18
}
