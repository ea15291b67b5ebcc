/*
 * Extends D with ID taking ZJ and DL, PC, and an integer KD.
 */
namespace A;
internal interface UE : D
{
	void ID(QJ A, DJ B, ZJ C, DL D);

	void PC(QJ A, DJ B);

	int KD { get; }
}
