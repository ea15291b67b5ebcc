/*
 * Extends F and D with a BorderStyle-based VB, SC, and two properties.
 */
namespace A;
using TelsaNex.Drawing;
using System.Windows.Forms;
internal interface QD : F, D
{
	void VB(QJ A, DJ B, BorderStyle C, MG D);

	void SC(QJ A, DJ B, DJ C);

	TI YB { get; }

	GJ AC { get; }
}
