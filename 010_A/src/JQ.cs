/*
 * Saves the image into the given stream, encoded in the requested ImageFormat, for example Png.
 */
namespace A
{
    internal sealed class JQ
    {
        protected internal static readonly JQ sv;
        internal static void A(System.Drawing.Image image, System.IO.Stream stream, System.Drawing.Imaging.ImageFormat format) => image.Save(stream, format);
    }
}
