/*
 * Declares the event KD, a read-only boolean JL and a native-sized integer OJ.
 */
namespace A;
using System;
internal interface TD
{
	event EventHandler KD;

	bool JL { get; }

	nint OJ { get; }
}
