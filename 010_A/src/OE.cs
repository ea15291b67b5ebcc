/*
 * Extends F and D with VB taking XK, plus read-only properties.
 */
namespace A;
using TelsaNex.Drawing;
internal interface OE : F, D
{
	void VB(QJ A, DJ B, XK C);

	TI XB { get; }

	TI YB { get; }

	int CC { get; }
}
