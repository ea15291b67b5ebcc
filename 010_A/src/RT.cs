/*
 * Creates, without throwing it, an ArgumentNullException naming the parameter.
 */
namespace A;
using System.Windows.Forms;
internal sealed class RT
{
	internal static readonly RT vk = new RT();
	internal static System.Exception A(string paramName) => new System.ArgumentNullException(paramName);
}
