/*
 * Extends F and D with VB over SK, ED over JL, and properties.
 */
namespace A;
using TelsaNex.Drawing;
internal interface PE : F, D
{
	void VB(QJ A, DJ B, SK C);

	void ED(QJ A, DJ B, JL C);

	TI XB { get; }

	TI YB { get; }

	int CC { get; }
}
