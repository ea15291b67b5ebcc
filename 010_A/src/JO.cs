/*
 * Stores a color as alpha plus integer hue in degrees and saturation and brightness on a 0–255
 * scale, converting from RGB at construction and back to RGB on demand through V, W and X. All
 * arithmetic is integer with fixed-point steps, so a round trip can shift a channel slightly: red
 * 255, green 100, blue 0 becomes hue 23 and comes back as 255, 98, 0. S, T and U compute one
 * component straight from RGB. Property setters wrap or clamp their values, while the HSB
 * constructors store theirs unchanged.
 */
using System;

namespace A
{
    internal struct JO
    {
        /// <summary>
        /// Channel masks and shift counts for a packed 32-bit color; W and X shift alpha by D (24)
        /// and blue by J (16), and green by a literal 8.
        /// </summary>
        internal const byte A = 255;
        internal const uint B = 16777215u;
        internal const int C = -16777216;
        internal const int D = 24;
        internal const uint E = 255u;
        internal const int F = 0;
        internal const uint G = 65280u;
        internal const int H = 8;
        internal const uint I = 16711680u;
        internal const int J = 16;

        /// <summary>
        /// Opacity byte; the three-int constructor sets it to 255, and Z reads and writes it.
        /// </summary>
        private byte alpha;
        /// <summary>
        /// Hue in degrees; FromRgb produces values from 0 to 359.
        /// </summary>
        private int hue;
        /// <summary>
        /// Saturation and brightness share the 0–255 scale that the BB and CB setters clamp to.
        /// </summary>
        private int saturation;
        private int brightness;

        public JO(byte alpha, byte red, byte green, byte blue)
        {
            // A struct constructor must assign every field before calling an instance method such
            // as FromRgb, so these zeros have to come first.
            this.hue = 0;
            this.saturation = 0;
            this.brightness = 0;
            this.alpha = alpha;
            this.FromRgb(red, green, blue, ref this.hue, ref this.saturation, ref this.brightness);
        }

        /// <summary>
        /// Takes alpha from DB and passes CB, BB and AB as the red, green and blue arguments.
        /// </summary>
        public JO(AE color)
        {
            this.hue = 0;
            this.saturation = 0;
            this.brightness = 0;
            this.alpha = color.DB;
            this.FromRgb(color.CB, color.BB, color.AB, ref this.hue, ref this.saturation, ref this.brightness);
        }

        /// <summary>
        /// Opaque shorthand that forwards to the four-argument constructor with alpha 255.
        /// </summary>
        public JO(int hue, int saturation, int brightness)
            : this((byte)255, hue, saturation, brightness)
        {
        }

        /// <summary>
        /// Stores the values as given; unlike the AB, BB and CB setters it neither wraps nor
        /// clamps.
        /// </summary>
        public JO(byte alpha, int hue, int saturation, int brightness)
        {
            this.alpha = alpha;
            this.hue = hue;
            this.saturation = saturation;
            this.brightness = brightness;
        }

        /// <summary>
        /// Equal when hue, saturation and brightness match; alpha is not compared, so colors
        /// differing only in opacity are equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj is JO)
            {
                JO other = (JO)obj;
                return this.hue == other.hue && this.saturation == other.saturation && this.brightness == other.brightness;
            }
            return false;
        }

        /// <summary>
        /// Puts hue at bit 18 and up, saturation in bits 8–15 and brightness in bits 0–7 when both
        /// lie in 0–255; hue 120, saturation 255, brightness 255 gives 31522815. Leaving alpha out
        /// keeps it consistent with Equals.
        /// </summary>
        public override int GetHashCode()
        {
            return this.hue << 18 | this.saturation << 8 | this.brightness;
        }

        /// <summary>
        /// Same test as Equals but without boxing; P returns its negation.
        /// </summary>
        public static bool O(JO left, JO right)
        {
            return left.hue == right.hue && left.saturation == right.saturation && left.brightness == right.brightness;
        }

        public static bool P(JO left, JO right)
        {
            return left.hue != right.hue || left.saturation != right.saturation || left.brightness != right.brightness;
        }

        private void ToRgb(int hue, int saturation, int brightness, ref int red, ref int green, ref int blue)
        {
            // Zero saturation means gray: every channel equals brightness and the sector
            // arithmetic is skipped.
            if (saturation == 0)
            {
                red = green = blue = brightness;
                return;
            }
            // Hue divided by 60 with 8 fractional bits: the high part is the 60-degree sector and
            // the low byte the position within it. Hue 90 gives 23040 / 60 = 384, so sector 1 and
            // fraction 128.
            int scaledHue = (hue << 8) / 60;
            int fraction = scaledHue & 255;
            int sector = scaledHue >> 8;
            // low is the smallest channel; falling drops from brightness toward low across a
            // sector and rising climbs from low toward brightness. For hue 90 at full saturation
            // and brightness, low is 0 and falling is 255 − 127 = 128.
            int low = brightness * (255 - saturation) / 255;
            int falling = brightness * (255 - ((saturation * fraction) >> 8)) / 255;
            int rising = brightness * (255 - ((saturation * (256 - fraction)) >> 8)) / 255;
            // Each sector fixes which channel sits at brightness, which at low and which moves;
            // the hue 90 example yields red 128, green 255, blue 0.
            switch (sector)
            {
                case 0:
                    red = brightness;
                    green = rising;
                    blue = low;
                    return;
                case 1:
                    red = falling;
                    green = brightness;
                    blue = low;
                    return;
                case 2:
                    red = low;
                    green = brightness;
                    blue = rising;
                    return;
                case 3:
                    red = low;
                    green = falling;
                    blue = brightness;
                    return;
                case 4:
                    red = rising;
                    green = low;
                    blue = brightness;
                    return;
                case 5:
                    red = brightness;
                    green = low;
                    blue = falling;
                    return;
                // A hue of 360 or more, or below 0, lands here and yields black.
                default:
                    red = green = blue = 0;
                    return;
            }
        }

        /// <summary>
        /// Brightness becomes the largest channel and saturation the max−min spread as a share of
        /// max, scaled to 255.
        /// </summary>
        private void FromRgb(int red, int green, int blue, ref int hue, ref int saturation, ref int brightness)
        {
            int max = Math.Max(red, Math.Max(green, blue));
            int min = Math.Min(red, Math.Min(green, blue));
            int delta = max - min;
            brightness = max;
            // A black input has max 0, so it gets saturation 0 instead of a division.
            if (max != 0)
            {
                saturation = 255 * delta / max;
            }
            else
            {
                saturation = 0;
            }
            int result;
            // Saturation is 0 whenever delta is 0, so this check also keeps the divisions below
            // from seeing a zero delta; grays get hue 0.
            if (saturation == 0)
            {
                result = 0;
            }
            else
            {
                // The largest channel picks a base of 0, 512 or 1024, which is 0, 120 or 240
                // degrees in 1/256 steps of 60 degrees; the other two channels' difference over
                // delta adds up to ±256.
                if (red == max)
                {
                    result = ((green - blue) << 8) / delta;
                }
                else if (green == max)
                {
                    result = 512 + ((blue - red) << 8) / delta;
                }
                else if (blue == max)
                {
                    result = 1024 + ((red - green) << 8) / delta;
                }
                else
                {
                    result = 0;
                }
                // Scales to degrees: red 255, green 128, blue 0 gives (128 << 8) / 255 = 128, then
                // 128 * 60 >> 8 = 30. Red 255, blue 128 gives −30, which wraps to 330.
                result = (result * 60) >> 8;
                if (result < 0)
                {
                    result += 360;
                }
            }
            hue = result;
        }

        /// <summary>
        /// Computes hue from RGB with the same steps as FromRgb, without building a JO.
        /// </summary>
        public static int S(int red, int green, int blue)
        {
            int max = Math.Max(red, Math.Max(green, blue));
            int min = Math.Min(red, Math.Min(green, blue));
            int delta = max - min;
            int saturation = 0;
            if (max != 0)
            {
                saturation = 255 * delta / max;
            }
            int hue = 0;
            if (saturation != 0)
            {
                if (red == max)
                {
                    hue = ((green - blue) << 8) / delta;
                }
                else if (green == max)
                {
                    hue = 512 + ((blue - red) << 8) / delta;
                }
                else if (blue == max)
                {
                    hue = 1024 + ((red - green) << 8) / delta;
                }
                else
                {
                    hue = 0;
                }
                hue = (hue * 60) >> 8;
                if (hue < 0)
                {
                    hue += 360;
                }
            }
            return hue;
        }

        /// <summary>
        /// Saturation from RGB: the max−min spread over max, scaled to 255; black returns 0.
        /// </summary>
        public static int T(int red, int green, int blue)
        {
            int max = Math.Max(red, Math.Max(green, blue));
            int min = Math.Min(red, Math.Min(green, blue));
            if (max != 0)
            {
                return 255 * (max - min) / max;
            }
            return 0;
        }

        /// <summary>
        /// Brightness from RGB is simply the largest channel value.
        /// </summary>
        public static int U(int red, int green, int blue)
        {
            return Math.Max(red, Math.Max(green, blue));
        }

        /// <summary>
        /// Converts back to RGB and builds an AE from alpha and the three channels in that order.
        /// </summary>
        public AE V()
        {
            int red = 0;
            int green = 0;
            int blue = 0;
            this.ToRgb(this.hue, this.saturation, this.brightness, ref red, ref green, ref blue);
            return new AE(this.alpha, (byte)red, (byte)green, (byte)blue);
        }

        /// <summary>
        /// Packs alpha &lt;&lt; 24, blue &lt;&lt; 16, green &lt;&lt; 8 and red in the low byte. Hue
        /// 0 at full saturation, brightness and alpha gives red 255 alone, so W returns −16776961
        /// as a signed int.
        /// </summary>
        public int W()
        {
            int red = 0;
            int green = 0;
            int blue = 0;
            this.ToRgb(this.hue, this.saturation, this.brightness, ref red, ref green, ref blue);
            return this.alpha << JO.D | blue << JO.J | green << 8 | red;
        }

        /// <summary>
        /// Same packing as W but unsigned; the red example above reads 4278190335.
        /// </summary>
        public uint X
        {
            get
            {
                int red = 0;
                int green = 0;
                int blue = 0;
                this.ToRgb(this.hue, this.saturation, this.brightness, ref red, ref green, ref blue);
                return (uint)this.alpha << JO.D | (uint)(blue << JO.J) | (uint)(green << 8) | (uint)red;
            }
        }

        /// <summary>
        /// True when saturation is below 5 out of 255, a near-gray test.
        /// </summary>
        public bool Y
        {
            get { return this.saturation < 5; }
        }

        public byte Z
        {
            get { return this.alpha; }
            set { this.alpha = value; }
        }

        /// <summary>
        /// The setter adjusts once: values above 359 lose 359 and negative values are added to 359,
        /// so 400 is stored as 41 and −10 as 349.
        /// </summary>
        public int AB
        {
            get { return this.hue; }
            set
            {
                this.hue = value;
                if (this.hue > 359)
                {
                    this.hue -= 359;
                }
                if (this.hue < 0)
                {
                    this.hue = 359 + this.hue;
                }
            }
        }

        /// <summary>
        /// Clamped to 0–255, so 300 is stored as 255 and −5 as 0.
        /// </summary>
        public int BB
        {
            get { return this.saturation; }
            set
            {
                this.saturation = value;
                if (this.saturation > 255)
                {
                    this.saturation = 255;
                }
                if (this.saturation < 0)
                {
                    this.saturation = 0;
                }
            }
        }

        /// <summary>
        /// Clamped to 0–255 like saturation; out-of-range input is pinned to the nearer end.
        /// </summary>
        public int CB
        {
            get { return this.brightness; }
            set
            {
                this.brightness = value;
                if (this.brightness > 255)
                {
                    this.brightness = 255;
                }
                if (this.brightness < 0)
                {
                    this.brightness = 0;
                }
            }
        }
    }
}
