/*
 * Converts skin values between strings and typed values: ints, bools, sizes, points, colors,
 * margins, base64 image data, fonts and a set of enums. The multi-field parsers accept comma- or
 * space-separated fields, using commas whenever one appears anywhere in the string. The numeric,
 * color, data and enum parsers throw on malformed input, while the two font parsers fall back to a
 * default font instead. The short-named static members at the end forward one-to-one to the full
 * parsers, apart from K, which formats.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

namespace A
{
    // Parses skin values from strings and formats them back to strings.
    internal sealed class Parser
    {
        /// <summary>
        /// Holds no state; every member is static, so an instance carries nothing.
        /// </summary>
        public Parser()
        {
        }
        #region InfInt
        /// <summary>
        /// Parse string to int
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static int ParseInt(string value)
        {
            // Parsed with the current culture; non-numeric text throws FormatException, values
            // outside the int range throw OverflowException, and null throws
            // ArgumentNullException.
            return int.Parse(value);
        }

        /// <summary>
        /// Return an int as a string
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string Format(int value)
        {
            // Written with the current culture, the same culture int.Parse uses in ParseInt, so
            // the text reads back to the same value.
            return Convert.ToString(value);
        }
        #endregion

        #region InfBool
        /// <summary>
        /// Parse string to bool
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static bool ParseBool(string value)
        {
            // bool.Parse accepts "True" or "False" in any case, with surrounding whitespace; any
            // other text throws FormatException.
            return bool.Parse(value);
        }

        /// <summary>
        /// Return a bool as a string
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string Format(bool value)
        {
            // Writes "True" or "False", both of which ParseBool accepts.
            return Convert.ToString(value);
        }
        #endregion

        #region InfString
        /// <summary>
        /// Return a string as a string
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string ParseString(string value)
        {
            // Returns the input unchanged, null included.
            return value;
        }
        #endregion

        #region InfSize
        /// <summary>
        /// Parse string "123 456" to Size(123, 456)
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static Size ParseSize(string value)
        {
            string[] s;

            // The separator is picked once for the whole string: "123 456" splits on the space,
            // while "123, 456" splits on the comma, leaving " 456", which int.Parse accepts
            // because it allows leading whitespace. Fields past the second are ignored, and fewer
            // than two throw IndexOutOfRangeException.
            if (value.IndexOf (',') >= 0)
            {
                s = value.Split(',');
            }
            else
            {
                s = value.Split(' ');
            }
            return new Size(int.Parse(s[0]), int.Parse(s[1]));
        }

        /// <summary>
        /// Convert a Size to a string "w,h"
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string Format(Size value)
        {
            // Writes the comma form, so ParseSize reads it back through its comma branch.
            return (Convert.ToString(value.Width) + "," + Convert.ToString(value.Height));
        }
        #endregion

        #region InfPoint
        /// <summary>
        /// Return a string as a string
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string Format(string value)
        {
            // Returns the input unchanged.
            return value;
        }
        /// <summary>
        /// Parse string "1234 678" to my Point class
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static EJ ParsePoint(string value)
        {
            string[] s;

            // Same separator rule as ParseSize: two fields are required, and any further fields
            // are ignored.
            if (value.IndexOf (',') >= 0)
            {
                s = value.Split(',');
            }
            else
            {
                s = value.Split(' ');
            }
            return new EJ(int.Parse(s[0]), int.Parse(s[1]));
        }
        public static string Format(EJ value)
        {
            // Written comma-separated, so ParsePoint takes its comma branch when reading it back.
            return (Convert.ToString(value.N) + "," + Convert.ToString(value.O));
        }
        #endregion

        #region InfColour
        public static TI ParseSkinColor(string value)
        {
            string[] s;

            // Same separator rule, but three fields are required; they go to the TI constructor in
            // input order.
            if (value.IndexOf (',') >= 0)
            {
                s = value.Split(',');
            }
            else
            {
                s = value.Split(' ');
            }
            return new TI(int.Parse(s[0]), int.Parse(s[1]), int.Parse(s[2]));
        }
        public static Color ParseColor(string value)
        {
            string[] s;

            if (value.IndexOf (',') >= 0)
            {
                s = value.Split(',');
            }
            else
            {
                s = value.Split(' ');
            }
            // Color.FromArgb with three arguments gives an alpha of 255; a component outside 0 to
            // 255 throws ArgumentException.
            return Color.FromArgb(int.Parse(s[0]), int.Parse(s[1]), int.Parse(s[2]));
        }
        public static string Format(TI value)
        {
            // Space-separated, so ParseSkinColor takes its space branch when reading it back.
            return (Convert.ToString(value.EB) + " " + Convert.ToString(value.DB) + " " + Convert.ToString(value.CB));
        }
        public static string Format(Color value)
        {
            // Alpha is not written, and ParseColor always yields alpha 255, so a translucent color
            // reads back as opaque.
            return (Convert.ToString(value.R) + " " + Convert.ToString(value.G) + " " + Convert.ToString(value.B));
        }
        #endregion

        #region InfMargins
        public static TelsaNex.Drawing.Margins ParseMargins(string value)
        {
            string[] s;

            if (value.IndexOf (',') >= 0)
            {
                s = value.Split(',');
            }
            else
            {
                s = value.Split(' ');
            }
            // Input order is left, right, top, bottom, while the constructor takes left, top,
            // right, bottom; "1 2 3 4" becomes Margins(1, 3, 2, 4).
            return new TelsaNex.Drawing.Margins(int.Parse(s[0]), int.Parse(s[2]), int.Parse(s[1]), int.Parse(s[3]));
        }
        public static string Format(TelsaNex.Drawing.Margins value)
        {
            // The output order is left, right, top, bottom, the order ParseMargins reads, so a
            // formatted value parses back to the same margins.
            return (Convert.ToString(value.Left) + " " + Convert.ToString(value.Right) + " " + Convert.ToString(value.Top) + " " + Convert.ToString(value.Bottom));
        }
        #endregion

        #region InfData and InfImage
        public static byte[] ParseData(string value)
        {
            // Throws FormatException when the text is not valid base64.
            return System.Convert.FromBase64String(value);
        }
        public static string FormatData(byte[] value)
        {
            return (System.Convert.ToBase64String(value));
        }
        /// <summary>
        /// Re-encodes the bitmap as PNG before base64, so the text always holds PNG bytes, whatever
        /// format the bitmap was loaded from.
        /// </summary>
        public static string FormatData(Bitmap value)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                value.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                return FormatData(ms.ToArray());
            }
        }
        public static GdiBitmap ParseGdiBitmap(string value)
        {
            // The byte[] constructor of GdiBitmap calls Create with keepPng false, so the result's
            // Bytes is null and its Save re-encodes from the handle rather than writing these
            // bytes back.
            return new GdiBitmap(ParseData(value));
        }
        public static Image ParseImage(string value)
        {
            // GDI+ requires the source stream to stay open for the image's lifetime, so this
            // stream is left open for the image.
            return Image.FromStream(new MemoryStream(ParseData(value)), false, false);
        }
        public static byte[] ToPngBytes(GdiBitmap value)
        {
            // Encodes from a bitmap GetNewBitmap builds from the handle (with alpha when
            // HasTrueAlpha is set), not from any stored PNG bytes, and disposes that temporary
            // bitmap once encoded.
            using (Bitmap b = value.GetNewBitmap())
            {
                using (MemoryStream ms = new MemoryStream())
                {
                    b.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                    return ms.ToArray();
                }
            }
        }
        /// <summary>
        /// The caller keeps ownership of the bitmap; only the stream is disposed here.
        /// </summary>
        public static byte[] ToPngBytes(Bitmap value)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                value.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                return ms.ToArray();
            }
        }
        #endregion

        #region InfText
        /// <summary>
        /// Return a string as a string
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string ParseText(string value)
        {
            // Returns the input unchanged.
            return value;
        }
        #endregion

        #region InfFont
        /// <summary>
        /// Expects "name,size[,style]". The size is parsed with the invariant culture, so "8.25"
        /// works in any locale, and float.Parse allows the space in "Arial, 9". The style is
        /// matched case-insensitively against Bold, Italic and "Bold Italic"; any other text leaves
        /// Regular.
        /// </summary>
        public static FJ ParseSkinFont(string value)
        {
            FJ font = null;
            string[] attrs = value.Split(',');
            try
            {
                FontStyle style = FontStyle.Regular;
                if (attrs.Length > 2)
                {
                    string s = attrs[2].Trim();
                    if (s != "")
                    {
                        if (string.Compare(s, "Bold", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            style = FontStyle.Bold;
                        }
                        else if (string.Compare(s, "Italic", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            style = FontStyle.Italic;
                        }
                        else if (string.Compare(s, "Bold Italic", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            style = FontStyle.Bold | FontStyle.Italic;
                        }
                    }
                }
                // A missing size field or an unparsable size throws into the catch below; so does
                // any exception from the FJ constructor.
                font = new FJ(attrs[0], float.Parse(attrs[1], CultureInfo.InvariantCulture), style);
            }
            catch
            {
                // Every failure ends here, so this parser never throws; a malformed value silently
                // becomes the control default font.
                font = new FJ(Control.DefaultFont);
            }
            return font;
        }

        /// <summary>
        /// Same field rules as ParseSkinFont, but it returns a System.Drawing.Font.
        /// </summary>
        public static Font ParseFont(string value)
        {
            Font font = null;
            string[] attrs = value.Split(',');
            try
            {
                FontStyle style = FontStyle.Regular;
                if (attrs.Length > 2)
                {
                    string s = attrs[2].Trim();
                    if (s != "")
                    {
                        if (string.Compare(s, "Bold", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            style = FontStyle.Bold;
                        }
                        else if (string.Compare(s, "Italic", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            style = FontStyle.Italic;
                        }
                        else if (string.Compare(s, "Bold Italic", StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            style = FontStyle.Bold | FontStyle.Italic;
                        }
                    }
                }
                // The Font constructor takes the size in points by default, matching the
                // SizeInPoints that Format writes.
                font = new Font(attrs[0], float.Parse(attrs[1], CultureInfo.InvariantCulture), style);
            }
            catch
            {
                // The fallback is a clone, so the caller owns every font this returns and may
                // dispose any of them.
                font = (Font)SystemFonts.DefaultFont.Clone();
            }
            return font;
        }

        /// <summary>
        /// Return a Font as a string
        /// </summary>
        /// <example>WinWord, 11</example>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string Format(Font value)
        {
            // Only Bold and Italic are kept, so Underline and Strikeout are lost. A font with
            // neither writes two fields, such as "Tahoma,8.25".
            if ((value.Style & (FontStyle.Bold | FontStyle.Italic)) == FontStyle.Regular)
            {
                // The size is written in invariant culture, so 8.25 comes back as 8.25 on reparse.
                return (value.Name + "," + value.SizeInPoints.ToString(CultureInfo.InvariantCulture));
            }
            // Bold and Italic together give "Bold, Italic" from ToString, and removing the comma
            // yields "Bold Italic", the text ParseFont accepts, so the extra field does not split
            // into a fourth one.
            return (value.Name + "," + value.SizeInPoints.ToString(CultureInfo.InvariantCulture) + "," + (value.Style & (FontStyle.Bold | FontStyle.Italic)).ToString().Replace(",", ""));
        }
        #endregion

        #region InfBkgrdType
        public static TelsaNex.VisualStyles.BkgrdType ParseBkgrdType(string value)
        {
            // Enum.Parse with ignoreCase true matches member names in any case, and also accepts
            // numeric strings and comma-separated names; an unknown name throws ArgumentException.
            // The enum parsers below work the same way.
            return (TelsaNex.VisualStyles.BkgrdType)Enum.Parse(typeof(TelsaNex.VisualStyles.BkgrdType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.BkgrdType value)
        {
            // Writes the member name, which ParseBkgrdType reads back.
            return value.ToString();
        }
        #endregion

        #region InfBorderType
        public static TelsaNex.VisualStyles.BorderType ParseBorderType(string value)
        {
            return (TelsaNex.VisualStyles.BorderType)Enum.Parse(typeof(TelsaNex.VisualStyles.BorderType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.BorderType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfFillType
        public static TelsaNex.VisualStyles.FillType ParseFillType(string value)
        {
            return (TelsaNex.VisualStyles.FillType)Enum.Parse(typeof(TelsaNex.VisualStyles.FillType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.FillType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfSizingType
        public static TelsaNex.VisualStyles.SizingType ParseSizingType(string value)
        {
            // Case-insensitive name lookup, as in ParseBkgrdType.
            return (TelsaNex.VisualStyles.SizingType)Enum.Parse(typeof(TelsaNex.VisualStyles.SizingType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.SizingType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfHorzAlign
        public static TelsaNex.VisualStyles.HorzAlign ParseHorzAlign(string value)
        {
            return (TelsaNex.VisualStyles.HorzAlign)Enum.Parse(typeof(TelsaNex.VisualStyles.HorzAlign), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.HorzAlign value)
        {
            return value.ToString();
        }
        #endregion

        #region InfContentAlign
        public static TelsaNex.VisualStyles.ContentAlign ParseContentAlign(string value)
        {
            return (TelsaNex.VisualStyles.ContentAlign)Enum.Parse(typeof(TelsaNex.VisualStyles.ContentAlign), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.ContentAlign value)
        {
            return value.ToString();
        }
        #endregion

        #region InfVertAlign
        public static TelsaNex.VisualStyles.VertAlign ParseVertAlign(string value)
        {
            return (TelsaNex.VisualStyles.VertAlign)Enum.Parse(typeof(TelsaNex.VisualStyles.VertAlign), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.VertAlign value)
        {
            return value.ToString();
        }
        #endregion

        #region InfOffsetType
        public static TelsaNex.VisualStyles.OffsetType ParseOffsetType(string value)
        {
            return (TelsaNex.VisualStyles.OffsetType)Enum.Parse(typeof(TelsaNex.VisualStyles.OffsetType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.OffsetType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfIconEffect
        public static TelsaNex.VisualStyles.IconEffect ParseIconEffect(string value)
        {
            // Case-insensitive name lookup, as in ParseBkgrdType.
            return (TelsaNex.VisualStyles.IconEffect)Enum.Parse(typeof(TelsaNex.VisualStyles.IconEffect), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.IconEffect value)
        {
            return value.ToString();
        }
        #endregion

        #region InfTextShadowType
        public static TelsaNex.VisualStyles.TextShadowType ParseTextShadowType(string value)
        {
            return (TelsaNex.VisualStyles.TextShadowType)Enum.Parse(typeof(TelsaNex.VisualStyles.TextShadowType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.TextShadowType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfImageLayout
        public static TelsaNex.VisualStyles.ImageLayout ParseImageLayout(string value)
        {
            return (TelsaNex.VisualStyles.ImageLayout)Enum.Parse(typeof(TelsaNex.VisualStyles.ImageLayout), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.ImageLayout value)
        {
            return value.ToString();
        }
        #endregion

        #region InfGlyphType
        public static TelsaNex.VisualStyles.GlyphType ParseGlyphType(string value)
        {
            // Case-insensitive name lookup, as in ParseBkgrdType.
            return (TelsaNex.VisualStyles.GlyphType)Enum.Parse(typeof(TelsaNex.VisualStyles.GlyphType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.GlyphType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfButtonImagesType
        public static TelsaNex.VisualStyles.ImageSelectType ParseImageSelectType(string value)
        {
            return (TelsaNex.VisualStyles.ImageSelectType)Enum.Parse(typeof(TelsaNex.VisualStyles.ImageSelectType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.ImageSelectType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfGlyphFontSizing
        public static TelsaNex.VisualStyles.GlyphFontSizingType ParseGlyphFontSizing(string value)
        {
            return (TelsaNex.VisualStyles.GlyphFontSizingType)Enum.Parse(typeof(TelsaNex.VisualStyles.GlyphFontSizingType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.GlyphFontSizingType value)
        {
            return value.ToString();
        }
        #endregion

        #region InfTrueSizeScaling
        public static TelsaNex.VisualStyles.TrueSizeScalingType ParseTrueSizeScaling(string value)
        {
            // Case-insensitive name lookup, as in ParseBkgrdType.
            return (TelsaNex.VisualStyles.TrueSizeScalingType)Enum.Parse(typeof(TelsaNex.VisualStyles.TrueSizeScalingType), value, true);
        }
        public static string Format(TelsaNex.VisualStyles.TrueSizeScalingType value)
        {
            // Writes the member name, which ParseTrueSizeScaling reads back.
            return value.ToString();
        }
        #endregion
    
        #region Short names (SJ)
        // The skin reader (IJ) calls these parsers by their short names.
        public static int A(string value) => ParseInt(value);
        /// <summary>
        /// C parses bools, so only "True" or "False" in any case is accepted.
        /// </summary>
        public static bool C(string value) => ParseBool(value);
        public static string D(string value) => ParseString(value);
        /// <summary>
        /// E and F both need at least two fields, separated by commas or spaces.
        /// </summary>
        public static Size E(string value) => ParseSize(value);
        public static EJ F(string value) => ParsePoint(value);
        public static TI G(string value) => ParseSkinColor(value);
        public static TelsaNex.Drawing.Margins I(string value) => ParseMargins(value);
        /// <summary>
        /// K is the only short name that formats rather than parses; it turns bytes into base64.
        /// </summary>
        public static string K(byte[] value) => FormatData(value);
        /// <summary>
        /// L yields a GdiBitmap that keeps no PNG bytes of its own.
        /// </summary>
        public static GdiBitmap L(string value) => ParseGdiBitmap(value);
        /// <summary>
        /// P never throws; a malformed font string gives the control default font.
        /// </summary>
        public static FJ P(string value) => ParseSkinFont(value);
        public static TelsaNex.VisualStyles.BkgrdType R(string value) => ParseBkgrdType(value);
        public static TelsaNex.VisualStyles.BorderType S(string value) => ParseBorderType(value);
        public static TelsaNex.VisualStyles.FillType T(string value) => ParseFillType(value);
        public static TelsaNex.VisualStyles.SizingType U(string value) => ParseSizingType(value);
        public static TelsaNex.VisualStyles.HorzAlign V(string value) => ParseHorzAlign(value);
        public static TelsaNex.VisualStyles.ContentAlign W(string value) => ParseContentAlign(value);
        public static TelsaNex.VisualStyles.VertAlign X(string value) => ParseVertAlign(value);
        public static TelsaNex.VisualStyles.OffsetType Y(string value) => ParseOffsetType(value);
        public static TelsaNex.VisualStyles.IconEffect Z(string value) => ParseIconEffect(value);
        public static TelsaNex.VisualStyles.TextShadowType AB(string value) => ParseTextShadowType(value);
        public static TelsaNex.VisualStyles.ImageLayout BB(string value) => ParseImageLayout(value);
        public static TelsaNex.VisualStyles.GlyphType CB(string value) => ParseGlyphType(value);
        public static TelsaNex.VisualStyles.ImageSelectType DB(string value) => ParseImageSelectType(value);
        public static TelsaNex.VisualStyles.GlyphFontSizingType EB(string value) => ParseGlyphFontSizing(value);
        public static TelsaNex.VisualStyles.TrueSizeScalingType FB(string value) => ParseTrueSizeScaling(value);
        #endregion
}
}
