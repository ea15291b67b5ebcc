/*
 * Holds a skin's palette as 32 independent read-write TI slots. There is no validation and no link
 * between slots. DesignerNames.Palette creates one instance per skin on first request and keeps it
 * in a ConditionalWeakTable keyed by the skin.
 */
namespace A
{
    /// <summary>
    /// The 32 palette colours a skin designer recolours with the rest of a skin (Skin.Palette).
    /// </summary>
    internal sealed class SkinPalette
    {
        /// <summary>
        /// Slots are numbered from one, Color1 to Color32. No indexer or array maps a number to a
        /// slot, so code that walks the palette must name all 32 properties.
        /// </summary>
        public TI Color1 { get; set; }
        public TI Color2 { get; set; }
        public TI Color3 { get; set; }
        public TI Color4 { get; set; }
        public TI Color5 { get; set; }
        public TI Color6 { get; set; }
        public TI Color7 { get; set; }
        public TI Color8 { get; set; }
        public TI Color9 { get; set; }
        public TI Color10 { get; set; }
        public TI Color11 { get; set; }
        public TI Color12 { get; set; }
        public TI Color13 { get; set; }
        public TI Color14 { get; set; }
        public TI Color15 { get; set; }
        public TI Color16 { get; set; }
        public TI Color17 { get; set; }
        public TI Color18 { get; set; }
        public TI Color19 { get; set; }
        public TI Color20 { get; set; }
        public TI Color21 { get; set; }
        public TI Color22 { get; set; }
        public TI Color23 { get; set; }
        public TI Color24 { get; set; }
        public TI Color25 { get; set; }
        public TI Color26 { get; set; }
        public TI Color27 { get; set; }
        public TI Color28 { get; set; }
        public TI Color29 { get; set; }
        public TI Color30 { get; set; }
        public TI Color31 { get; set; }
        public TI Color32 { get; set; }
    }
}
