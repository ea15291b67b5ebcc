/*
 * Declares K-returning methods taking a form, a control or native integers, plus three methods
 * that return nothing.
 */
namespace A;
using System;
using System.Windows.Forms;
internal interface U
{
	K MB(Form A, XG B);

	K NB(Control A);

	K OB(nint A, XG B);

	K PB(nint A, string B, XG C);

	void QB(K A);

	void RB(K A);

	void SB(nint A);
}
