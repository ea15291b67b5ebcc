/*
 * Extends F and D with VB taking PG, plus read-only properties.
 */
namespace A;
using TelsaNex.Drawing;
internal interface NE : F, D
{
	void VB(QJ A, DJ B, PG C);

	TI XB { get; }

	TI YB { get; }

	TI ZB { get; }

	GJ AC { get; }

	GJ BC { get; }

	int CC { get; }
}
