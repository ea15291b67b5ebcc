/*
 * Extends D with two read-only properties, YB of type TI and AC of type GJ.
 */
namespace A;
using TelsaNex.Drawing;
internal interface ZE : D
{
	TI YB { get; }

	GJ AC { get; }
}
