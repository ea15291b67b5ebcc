namespace A;
using TelsaNex.Drawing;
using System.Windows.Forms;
/// <summary>
/// Extends D with PE and QE taking TabAlignment, NC and PC taking strings, SC, and LC.
/// </summary>
internal interface XE : D
{
	void PE(QJ A, DJ B, HK C, OL D, TabAlignment E);

	void NC(QJ A, string B, DJ C, FJ D, uint E);

	void PC(QJ A, string B, DJ C, FJ D, uint E);

	void QE(QJ A, DJ B, QL C, TabAlignment D);

	void SC(QJ A, DJ B, DJ C);

	bool LC { get; }
}
