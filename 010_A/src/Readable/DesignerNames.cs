using System.Collections;
using System.Runtime.CompilerServices;
using TelsaNex.VisualStyles;

namespace A
{
    /// <summary>
    /// Readable names that the skin designer (TelsaNex.VisualStyles.Designer) uses for the skin
    /// types: Skin is FG, SkinElement CO, ElementNode OI, SkinColor TI, SkinBitmap GdiBitmap,
    /// SkinDocument IJ, SkinSection KD, ColorShifter OJ and SkinSerializer Parser.
    /// </summary>
    internal static class DesignerNames
    {
        private static readonly ConditionalWeakTable<FG, SkinPalette> Palettes = new ConditionalWeakTable<FG, SkinPalette>();

        extension(FG skin)
        {
            /// <summary>The skin's parts by name (the GLOBALS entry is not a part).</summary>
            public Hashtable Elements => skin.IC;

            /// <summary>The skin's palette; the skin file holds none, so it starts empty and lives as long as the skin.</summary>
            public SkinPalette Palette => Palettes.GetValue(skin, key => new SkinPalette());
        }

        extension(CO element)
        {
            public string Name => element.AF;

            /// <summary>Only parts the skin file defines are recoloured.</summary>
            public bool Colorizable => element.BF;

            public GlyphType GlyphType => element.JJ;

            public GdiBitmap BackgroundImage => element.SG;
            public GdiBitmap GlyphImage1 => element.TG;
            public GdiBitmap GlyphImage2 => element.UG;
            public GdiBitmap GlyphImage3 => element.VG;
            public GdiBitmap GlyphImage4 => element.WG;
            public GdiBitmap GlyphImage5 => element.XG;
            public GdiBitmap OverlayImage => element.YG;
            public GdiBitmap GlyphSource => element.ZG;

            public string BackgroundFile => element.AH;
            public string GlyphFile1 => element.BH;
            public string GlyphFile2 => element.CH;
            public string GlyphFile3 => element.DH;
            public string GlyphFile4 => element.EH;
            public string GlyphFile5 => element.FH;
            public string OverlayFile => element.HH;

            /// <summary>The colour left out of the background images (TRANSPARENTCOLOR).</summary>
            public TI BackgroundMask => element.JI;

            /// <summary>The colour left out of the glyph images (GLYPHTRANSPARENTCOLOR).</summary>
            public TI GlyphMask => element.UI;

            public TI BackColor
            {
                get => element.BI;
                set => element.BI = value;
            }

            public TI ForeColor
            {
                get => element.ZH;
                set => element.ZH = value;
            }

            public TI BorderColor
            {
                get => element.XH;
                set => element.XH = value;
            }

            public TI LightColor
            {
                get => element.EI;
                set => element.EI = value;
            }

            public TI DarkColor
            {
                get => element.HI;
                set => element.HI = value;
            }

            public TI DisabledColor
            {
                get => element.AI;
                set => element.AI = value;
            }

            public TI HotColor
            {
                get => element.QI;
                set => element.QI = value;
            }
        }

        extension(OI node)
        {
            public CO Element => node.E;
        }

        extension(TI color)
        {
            public bool IsEmpty => color.X;
        }

        extension(GdiBitmap bitmap)
        {
            public void CopyFrom(GdiBitmap source) => bitmap.CopyBits(source);
        }

        extension(IJ document)
        {
            public JD Sections => document.M;
            public LD Resources => document.N;
        }

        extension(OJ)
        {
            public static void Shift(GdiBitmap source, GdiBitmap target, TI mask, int hue, int saturation, int brightness, bool preserveGrays, bool colorize) => OJ.B(source, target, mask, hue, saturation, brightness, preserveGrays, colorize);

            public static TI Shift(TI color, int hue, int saturation, int brightness, bool preserveGrays, bool colorize) => OJ.B(color, hue, saturation, brightness, preserveGrays, colorize);
        }

        extension(Parser)
        {
            public static string ColorToString(TI color) => Parser.Format(color);
            public static byte[] GetBytes(GdiBitmap bitmap) => Parser.ToPngBytes(bitmap);
            public static string Encode(byte[] data) => Parser.FormatData(data);
        }
    }
}
