/*
 * Extends D with FD, GD and NC taking TK, a two-argument PC, and read-only properties.
 */
namespace A;
using TelsaNex.Drawing;
internal interface RE : D
{
	void FD(QJ A, DJ B, TK C);

	void GD(QJ A, DJ B, TK C);

	void NC(QJ A, string B, DJ C, FJ D, TI E, uint F, TK G);

	void PC(QJ A, DJ B);

	GJ AC { get; }

	GJ BC { get; }

	TI XB { get; }

	TI YB { get; }

	TI ZB { get; }

	int HD { get; }

	int CC { get; }
}
