/*
 * Three-member enumeration with values A, B and C numbered zero to two.
 */
namespace A;
internal enum PJ
{
	A,
	B,
	C
}
