/*
 * Four-member enumeration, values A through D numbered zero to three.
 */
namespace A;
internal enum WL
{
	A,
	B,
	C,
	D
}
