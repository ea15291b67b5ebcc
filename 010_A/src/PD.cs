/*
 * Extends F and D with VB taking CL, plus read-only properties.
 */
namespace A;
using TelsaNex.Drawing;
internal interface PD : F, D
{
	void VB(QJ A, DJ B, CL C);

	TI XB { get; }

	TI YB { get; }

	TI ZB { get; }

	int CC { get; }
}
