/*
 * Extends D with methods keyed by GH, ML, CK and NL, a Margins lookup BD for a CK, and an LC test
 * on a CK.
 */
namespace A;
using TelsaNex.Drawing;
internal interface OD : D
{
	void VB(QJ A, DJ B, GH C);

	void KC(QJ A, DJ B, ML C);

	void AD(QJ A, DJ B, CK C, ML D);

	void WB(QJ A, DJ B, CK C, NL D);

	void NC(QJ A, string B, DJ C, CK D, FJ E, uint F, NL G);

	Margins BD(CK A);

	TI YB { get; }

	GJ CD { get; }

	GJ AC { get; }

	bool LC(CK A);
}
