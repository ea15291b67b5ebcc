/*
 * Declares two parameterless methods, BK and CK, that return nothing.
 */
namespace A;
internal interface S
{
	void BK();

	void CK();
}
