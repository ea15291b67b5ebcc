/*
 * Extends D with LD taking VL, MD and ND taking MK and WL, plus properties.
 */
namespace A;
using TelsaNex.Drawing;
internal interface VE : D
{
	void LD(QJ A, DJ B, VL C);

	void MD(QJ A, MK B, DJ C, WL D);

	void ND(QJ A, MK B, DJ C, string D, uint E, WL F);

	FJ OD { get; }

	bool PD { get; }
}
