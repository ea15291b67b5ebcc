/*
 * Flags enum in which B, C, D and E are single bits; G is B|C, F is D|E, and H is all four.
 */
namespace A;
using System;
[Flags]
internal enum WI
{
	A = 0,
	B = 1,
	C = 2,
	D = 4,
	E = 8,
	F = 12,
	G = 3,
	H = 15
}
