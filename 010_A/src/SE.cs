/*
 * Extends F and D with a VB taking BorderStyle and NG, SC, and AC.
 */
namespace A;
using TelsaNex.Drawing;
using System.Windows.Forms;
internal interface SE : F, D
{
	void VB(QJ A, DJ B, BorderStyle C, NG D);

	void SC(QJ A, DJ B, DJ C);

	GJ AC { get; }
}
