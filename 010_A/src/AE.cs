using System.Runtime.InteropServices;

namespace A
{
    /// <summary>
    /// One 32-bit pixel as GDI stores it: blue (AB), green (BB), red (CB) and alpha (DB), in that
    /// byte order, so arrays of it can be pinned and handed to GetBitmapBits and SetBitmapBits.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    internal struct AE
    {
        public byte AB;
        public byte BB;
        public byte CB;
        public byte DB;

        public AE(byte alpha, byte red, byte green, byte blue)
        {
            this.DB = alpha;
            this.CB = red;
            this.BB = green;
            this.AB = blue;
        }

        /// <summary>An opaque colour.</summary>
        public AE(byte red, byte green, byte blue) : this(255, red, green, blue)
        {
        }

        /// <summary>Same colour: red, green and blue match; alpha is not compared.</summary>
        public static bool Q(AE first, AE second)
        {
            return first.CB == second.CB && first.BB == second.BB && first.AB == second.AB;
        }

        /// <summary>The colour as hue, saturation and brightness.</summary>
        public JO R()
        {
            return new JO(this);
        }
    }
}
