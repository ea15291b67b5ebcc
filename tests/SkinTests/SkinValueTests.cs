/*
 * Builds a skin file in memory and reads it through the reader IJ, which takes it as a UTF-8
 * stream; parts are fetched by name with W and their typed values are checked on the CO it
 * returns. Other tests call Parser's static methods directly: malformed text must raise one
 * particular exception, and text made by Format must parse back to the same value. Each reader is
 * disposed by its using block.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using A;
using TelsaNex.VisualStyles;
using Xunit;

namespace SkinTests
{
    /// <summary>
    /// Reading a skin's values: the skin reader (IJ) over a skin file, and the value rules of
    /// the parser (Parser, which the reader calls SJ). No image and no GLOBALS or SYSMETRICS
    /// section is read: those build GDI bitmaps or ask Windows for its system colours.
    /// </summary>
    public class SkinValueTests
    {
        /// <summary>
        /// One part carrying one attribute of each kind checked below, so a single read covers
        /// colour, margins, enum, count, bool and size.
        /// </summary>
        private const string SkinFile =
            "<?xml version=\"1.0\"?>" +
            "<Skin Name=\"Test\" Version=\"1.0\">" +
            "<Part Name=\"Button.PushButton\" TextColor=\"200 100 50\" SizingMargins=\"1 2 3 4\" " +
            "BgType=\"borderfill\" ImageCount=\"5\" Transparent=\"True\" MinSize=\"12,34\" />" +
            "</Skin>";

        /// <summary>
        /// Wrapping the text in a MemoryStream means no skin file on disk is needed.
        /// </summary>
        private static IJ Read(string skin)
        {
            return new IJ(new MemoryStream(Encoding.UTF8.GetBytes(skin)));
        }

        [Fact]
        public void ReadsThePartsOfASkinFile()
        {
            using (IJ reader = Read(SkinFile))
            {
                // The file writes the name in mixed case, yet the upper-case name finds the part.
                CO button = reader.W("BUTTON.PUSHBUTTON");
                Assert.True(button.BF);
                // EB, DB and CB take the three numbers of "200 100 50" in that order.
                Assert.Equal(new byte[] { 200, 100, 50 }, new[] { button.ZH.EB, button.ZH.DB, button.ZH.CB });
                // Sizing margins are written left, right, top, bottom.
                Assert.Equal(new[] { 1, 2, 3, 4 }, new[] { button.TH.Left, button.TH.Right, button.TH.Top, button.TH.Bottom });
                Assert.Equal(BkgrdType.BorderFill, button.YI);
                Assert.Equal(5, button.PF);
                Assert.True(button.CF);
                Assert.Equal(new Size(12, 34), button.MH);
                // A part the file lacks is still there, empty.
                Assert.False(reader.W("LABEL").BF);
            }
        }

        [Fact]
        public void ABadValueNamesItsProperty()
        {
            // Only the ImageCount value changes, so the error can come only from that property,
            // and its message carries the name in upper case.
            string skin = SkinFile.Replace("ImageCount=\"5\"", "ImageCount=\"five\"");
            using (IJ reader = Read(skin))
            {
                FormatException error = Assert.Throws<FormatException>(() => reader.W("BUTTON.PUSHBUTTON"));
                Assert.Contains("IMAGECOUNT", error.Message);
            }
        }

        /// <summary>
        /// "12" gives a size only one number, so reaching the second fails. A double space between
        /// numbers is a format error, not skipped, and a colour needs three numbers, not two.
        /// </summary>
        [Theory]
        [InlineData("size", "12", typeof(IndexOutOfRangeException))]
        [InlineData("size", "12  34", typeof(FormatException))]
        [InlineData("colour", "1 2", typeof(IndexOutOfRangeException))]
        [InlineData("bool", "yes", typeof(FormatException))]
        [InlineData("enum", "Sideways", typeof(ArgumentException))]
        [InlineData("data", "not base64!", typeof(FormatException))]
        public void MalformedValuesAreRefused(string kind, string text, Type error)
        {
            Action parse;
            switch (kind)
            {
            case "size": parse = () => Parser.ParseSize(text); break;
            case "colour": parse = () => Parser.ParseSkinColor(text); break;
            case "bool": parse = () => Parser.ParseBool(text); break;
            case "enum": parse = () => Parser.ParseBkgrdType(text); break;
            default: parse = () => Parser.ParseData(text); break;
            }
            Assert.Throws(error, parse);
        }

        [Fact]
        public void FormattedValuesReadBack()
        {
            TelsaNex.Drawing.Margins margins = Parser.ParseMargins("1 2 3 4");
            Assert.Equal("1 2 3 4", Parser.Format(margins));
            Assert.Equal(new Size(7, 8), Parser.ParseSize(Parser.Format(new Size(7, 8))));
            // The colour is first read with commas, then formatted and read again, so Format's
            // output must be text ParseSkinColor accepts.
            TI colour = Parser.ParseSkinColor(Parser.Format(Parser.ParseSkinColor("9,8,7")));
            Assert.Equal(new byte[] { 9, 8, 7 }, new[] { colour.EB, colour.DB, colour.CB });
            using (Font font = new Font(FontFamily.GenericSansSerif, 8.25f, FontStyle.Bold | FontStyle.Italic))
            using (Font back = Parser.ParseFont(Parser.Format(font)))
            {
                Assert.Equal(FontStyle.Bold | FontStyle.Italic, back.Style);
                // The fractional size of 8.25 points must survive the round trip exactly.
                Assert.Equal(8.25f, back.SizeInPoints);
            }
        }
    }
}
