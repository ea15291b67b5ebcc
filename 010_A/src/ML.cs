/*
 * Three-member enumeration with values A, B and C numbered zero to two.
 */
namespace A;
internal enum ML
{
	A,
	B,
	C
}
