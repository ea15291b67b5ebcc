/*
 * Rotates or flips an image in place, as the given RotateFlipType directs.
 */
namespace A;
using System.Windows.Forms;
internal sealed class SQ
{
	protected internal static readonly SQ vp = new SQ();
	internal static void A(System.Drawing.Image image, System.Drawing.RotateFlipType type) => image.RotateFlip(type);
}
