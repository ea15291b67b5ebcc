namespace A;
/// <summary>
/// Six-member enumeration, values A through F numbered zero to five.
/// </summary>
internal enum NL
{
	A,
	B,
	C,
	D,
	E,
	F
}
