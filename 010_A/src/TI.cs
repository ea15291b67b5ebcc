/*
 * Stores a colour as a packed value in the layout ColorTranslator.ToWin32 produces, low byte first
 * as EB, DB, CB, along with the KnownColor it came from. Equality and hashing use only the packed
 * value, so TI values from different known colours with the same packed value compare equal.
 */
namespace A
{
	internal struct TI
	{
		private int colorRef;
		private int oKnownColor;
		public TI(int ap)
		{
			oKnownColor = 0;
			colorRef = ap;
		}
		public TI(int ap, int aq, int ar)
		{
			oKnownColor = 0;
			// ap goes in the low byte, aq in the next byte and ar in bits 16 to 23. Example: (1,
			// 2, 3) gives 3 << 16 | 2 << 8 | 1 = 197121.
			colorRef = ar << TI.K | aq << 8 | ap;
		}
		public TI(System.Drawing.Color ap)
		{
			oKnownColor = (int) ap.ToKnownColor();
			// Color.Empty maps to the sentinel A, and the known colour numbered C maps to B. Every
			// other colour, including other known ones, is packed by ToWin32.
			if (ap.IsEmpty)
				colorRef = TI.A;
			else if (oKnownColor == TI.C)
				colorRef = TI.B;
			else
				colorRef = System.Drawing.ColorTranslator.ToWin32(ap);
		}
		public static TI N = new TI(2130772483);
		public static TI O = new TI(0);
		public static TI P = new TI(16777215);
		public static TI Q = new TI(255);
		public static TI R = new TI(16711935);
		public static TI S = new TI(-65281);
		internal const int A = 2130772483;
		internal const int B = 16711935;
		internal const int C = 27;
		internal const int D = -65281;
		internal const uint E = 16777215u;
		internal const uint F = 255u;
		internal const int G = 0;
		internal const uint H = 65280u;
		internal const int I = 8;
		internal const uint J = 16711680u;
		internal const int K = 16;
		public override bool Equals(object obj)
		{
			if (obj is TI)
			{
				TI ti = (TI) obj;
				return colorRef == ti.colorRef;
			}
			return false;
		}
		public override int GetHashCode()
		{
			return colorRef;
		}
		public static bool T(TI A, TI ap)	// ==
		{
			return A.colorRef == ap.colorRef;
		}
		public static bool U(TI A, TI ap)	// !=
		{
			return A.colorRef != ap.colorRef;
		}
		public System.Drawing.Color V()
		{
			// The sentinel A comes back as Color.Empty, and a stored known colour is rebuilt
			// through FromKnownColor. Only other values are built from the packed bytes.
			if (colorRef == TI.A)
				return System.Drawing.Color.Empty;
			if (this.oKnownColor > 0)
				return System.Drawing.Color.FromKnownColor((System.Drawing.KnownColor) this.oKnownColor);
			int blue = colorRef & 0xff;
			int red = (colorRef >> 8) & 0xff;
			return System.Drawing.Color.FromArgb(blue, red, this.CB);
		}
		public static TI W(CH ap)
		{
			return new TI(EG.J((int)ap));
		}
		public bool X { get { return colorRef == TI.A; } }
		public bool Y  { get { return this.oKnownColor != 0x49 && colorRef == TI.B; } }
		public int Z { get { return colorRef; } }
		/// <summary>
		/// AB and BB are the smallest and largest of the three bytes; for 0x00102030, AB is 0x10
		/// and BB is 0x30.
		/// </summary>
		public int AB { get { return System.Math.Min(this.EB, System.Math.Min(this.DB, this.CB)); } }
		public int BB { get { return System.Math.Max(this.EB, System.Math.Max(this.DB, this.CB)); } }
		public byte CB { get { return (byte) ((colorRef >> TI.K) & 0xff); } }
		public byte DB { get { return (byte) ((colorRef >> 8) & 0xff); }}
		public byte EB { get { return (byte) (colorRef & 0xff); } }
		public bool FB { get { return this.oKnownColor != 0 && (this.oKnownColor < TI.C || this.oKnownColor > 167); } }	// system colors.
		public System.Drawing.KnownColor GB { get { return (System.Drawing.KnownColor) this.oKnownColor; } }
		// Readable names of the same colour (VisualState).
		public bool IsAlpha => this.Y;
		public bool IsSystem => this.FB;
		public System.Drawing.KnownColor SysColor => this.GB;
		public int Win32Color => this.Z;
		public System.Drawing.Color ToColor() => this.V();
		/// <summary>
		/// A solid brush of this colour, made once per colour and kept for the life of the process.
		/// </summary>
		public System.IntPtr BrushHandle
		{
			get
			{
				lock (Brushes)
				{
					GJ brush;
					if (!Brushes.TryGetValue(this.colorRef, out brush))
					{
						brush = new GJ(this);
						Brushes[this.colorRef] = brush;
					}
					return brush.H;
				}
			}
		}
		/// <summary>
		/// Shared by all TI values and locked in BrushHandle. It is keyed by the packed value, so
		/// equal TI share one GJ.
		/// </summary>
		private static readonly System.Collections.Generic.Dictionary<int, GJ> Brushes = new System.Collections.Generic.Dictionary<int, GJ>();
	}
}
