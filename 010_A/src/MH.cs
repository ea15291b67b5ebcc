/*
 * Declares a contract extending IF: a four-integer method QD, methods RD and ED taking EJ,
 * read-only integer and DJ properties, and four settable properties.
 */
namespace A;
using TelsaNex.Drawing;
internal interface MH : IF
{
	void QD(int A, int B, int C, int D);

	void RD(EJ A);

	TG ED(EJ A);

	SG SD { get; }

	int TD { get; }

	int UD { get; }

	int VD { get; }

	int WD { get; }

	int XD { get; }

	int YD { get; }

	DJ ZD { get; }

	DJ AE { get; }

	DJ BE { get; }

	DJ CE { get; }

	DJ DE { get; }

	DJ EE { get; }

	DL FE { get; set; }

	int GE { get; set; }

	bool HE { get; set; }

	bool IE { get; set; }
}
