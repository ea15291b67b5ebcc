/*
 * Extends D with ID taking ZJ and DL, PC, and an integer JD.
 */
namespace A;
internal interface TE : D
{
	void ID(QJ A, DJ B, ZJ C, DL D);

	void PC(QJ A, DJ B);

	int JD { get; }
}
