/*
 * Opens a FileStream on a path with the given file mode and access rights.
 */
namespace A;
using System.Windows.Forms;
internal sealed class VV
{
	internal static readonly VV wr = new VV();
	internal static System.IO.FileStream A(string path, System.IO.FileMode mode, System.IO.FileAccess access) => new System.IO.FileStream(path, mode, access);
}
