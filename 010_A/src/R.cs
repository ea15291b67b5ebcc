/*
 * Declares a single settable property, AK, of type Control.
 */
namespace A;
using System.Windows.Forms;
internal interface R
{
	Control AK { get; set; }
}
