/*
 * Extends D with RE and SE taking YJ and FL, plus two integer properties.
 */
namespace A;
internal interface YE : D
{
	void RE(QJ A, DJ B, YJ C, FL D);

	void SE(QJ A, DJ B, YJ C, FL D);

	int CC { get; }

	int TE { get; }
}
