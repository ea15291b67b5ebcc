/*
 * Creates a Bitmap from a GDI bitmap handle via Image.FromHbitmap.
 */
namespace A;
using System.Windows.Forms;
internal sealed class UQ
{
	internal static readonly UQ wf = new UQ();
	internal static System.Drawing.Bitmap A(System.IntPtr hBitmap) => System.Drawing.Image.FromHbitmap(hBitmap);
}
