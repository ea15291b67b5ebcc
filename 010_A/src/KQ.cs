/*
 * Returns the PNG image format, used when encoding images through Image.Save.
 */
namespace A
{
    internal sealed class KQ
    {
        internal static readonly KQ td;
        internal static System.Drawing.Imaging.ImageFormat A() => System.Drawing.Imaging.ImageFormat.Png;
    }
}
