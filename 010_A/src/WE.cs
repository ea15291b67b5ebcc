namespace A;
using TelsaNex.Drawing;
using System.Drawing;
using System.Windows.Forms;
/// <summary>
/// Broad contract extending F, VE and D: methods taking QJ and DJ with FK, WK, GH, LN or ZK
/// arguments, plus a DJ query XD and an LC test over FK, and many read-only Size, Margins, integer
/// and boolean properties.
/// </summary>
internal interface WE : F, VE, D
{
	void QD(QJ A, DJ B, FK C, WK D);

	void RD(QJ A, DJ B, FK C, WK D);

	void SD(QJ A, DJ B, GH C);

	void TD(QJ A, DJ B, LN C, WK D);

	void UD(QJ A, DJ B, DJ C, FK D, string E, WK F);

	void VD(QJ A, DJ B, FK C, ZK D);

	void WD(QJ A, DJ B, ZK C);

	void SC(QJ A, DJ B, DJ C);

	DJ XD(FK A, DJ B);

	bool LC(FK A);

	TI YD { get; }

	GJ AC { get; }

	TI YB { get; }

	bool ZD { get; }

	bool AE { get; }

	int BE { get; }

	int CE { get; }

	Size DE { get; }

	bool EE { get; }

	int FE { get; }

	int GE { get; }

	int HE { get; }

	int IE { get; }

	Size JE { get; }

	int KE { get; }

	Margins LE { get; }

	Margins ME { get; }

	bool NE { get; }

	bool OE { get; }
}
