/*
 * Creates a Bitmap of the given width, height and stride, in the given pixel format, over the
 * pixel data found at scan0.
 */
namespace A;
using System.Windows.Forms;
internal sealed class TQ
{
	internal static readonly TQ vx = new TQ();
	internal static System.Drawing.Bitmap A(int width, int height, int stride, System.Drawing.Imaging.PixelFormat format, System.IntPtr scan0) => new System.Drawing.Bitmap(width, height, stride, format, scan0);
}
