namespace A
{
    /// <summary>
    /// The frame being measured (a KH layout), as the readable native skins see it: the style
    /// they choose sets the border width.
    /// </summary>
    internal sealed class CalcsState
    {
        private readonly KH layout;

        public CalcsState(KH layout)
        {
            this.layout = layout;
        }

        /// <summary>Background: no border; Flat: one pixel; Sunken: a 3D client edge of two pixels.</summary>
        public NcStateStyle Style
        {
            set => this.layout.OD = value == NcStateStyle.Sunken ? 2 : value == NcStateStyle.Flat ? 1 : 0;
        }
    }
}
