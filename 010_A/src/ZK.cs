/*
 * Eight-member enumeration, values A through H numbered zero to seven.
 */
namespace A;
internal enum ZK
{
	A,
	B,
	C,
	D,
	E,
	F,
	G,
	H
}
