/*
 * Declares M, which produces a QJ from a Size, and N, which takes Margins and WK.
 */
namespace A;
using TelsaNex.Drawing;
using System.Drawing;
internal interface Y
{
	QJ M(Size A);

	void N(QJ A, DJ B, Margins C, WK D);
}
