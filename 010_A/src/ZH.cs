/*
 * Declares object-returning methods taking a Form, a Control or a native integer, plus D taking a
 * Control.
 */
namespace A;
using System.Windows.Forms;
internal interface ZH
{
	object A(Form A);

	object B(Control A);

	object C(nint A, string B, XG C);

	void D(Control A);
}
