using System;
using System.ComponentModel;
using System.Drawing;
using System.Security.Permissions;

namespace TelsaNex.Drawing
{
	/// <summary>Represents values that indicate top, left, bottom, and right margin sizes.</summary>
	[System.ComponentModel.TypeConverter(typeof(MarginsConverter))]
	internal struct Margins
	{
		// Fields
		private int m_nL;
		private int m_nT;
		private int m_nR;
		private int m_nB;

		// Methods
		/// <summary>Initializes an instance of the <see cref="Margins"/> structure with the specified values for the left, top, right, and bottom margin widths.</summary>
		/// <param name="l">The left margin width.</param>
		/// <param name="t">The top margin width.</param>
		/// <param name="r">The right margin width.</param>
		/// <param name="b">The bottom margin width.</param>
		public Margins(int l, int t, int r, int b)
		{
			m_nL = l;
			m_nT = t;
			m_nR = r;
			m_nB = b;
		}

		/// <summary>Initializes an instance of the <see cref="Margins"/> structure with the specified horizontal and vertical margin widths.</summary>
		/// <param name="nWidth">The width of the left and right margins.</param>
		/// <param name="nHeight">The width of the top and bottom margins.</param>
		public Margins(int nWidth, int nHeight)
		{
			m_nL = nWidth;
			m_nT = nHeight;
			m_nR = nWidth;
			m_nB = nHeight;
		}

		/// <summary>Initializes an instance of the <see cref="Margins"/> structure with all margins set to the specified width.</summary>
		/// <param name="nSize">The width of the left, top, right, and bottom margins.</param>
		public Margins(int nSize)
		{
			m_nL = nSize;
			m_nT = nSize;
			m_nR = nSize;
			m_nB = nSize;
		}

		/// <summary>Returns a string that represents this <see cref="Margins"/>.</summary>
		/// <returns>A string that represents this instance.</returns>
		public override string ToString()
		{
			// The text does not include the margin values.
			return A.NO.A(3037);
		}

		/// <summary>Creates a <see cref="Margins"/> with the specified values for the left, top, right, and bottom margin widths.</summary>
		/// <returns>The new <see cref="Margins"/>.</returns>
		/// <param name="nLeft">The left margin width.</param>
		/// <param name="nTop">The top margin width.</param>
		/// <param name="nRight">The right margin width.</param>
		/// <param name="nBottom">The bottom margin width.</param>
		public static Margins FromLTRB(int nLeft, int nTop, int nRight, int nBottom)
		{
			return new Margins(nLeft, nTop, nRight, nBottom);
		}

		/// <summary>Compares this <see cref="Margins"/> object to another object to determine if they are equal.</summary>
		/// <returns>true if the specified <see cref="Margins"/> object has the same values for the <see cref="Left"/>, <see cref="Top"/>, <see cref="Right"/>, and <see cref="Bottom"/> properties; otherwise, false.</returns>
		/// <param name="obj">The object to test for equality.</param>
		public override bool Equals(object obj)
		{
			if (obj is Margins)
			{
				Margins other = (Margins)obj;
				// Equal only when all four sides match; a non-Margins object goes to WS.A.
				return other.m_nL == m_nL && other.m_nT == m_nT && other.m_nR == m_nR && other.m_nB == m_nB;
			}
			return A.WS.A((Object)this, obj);
		}

		/// <summary>Returns a hash code of this <see cref="Margins"/>.</summary>
		/// <returns>An integer hash code.</returns>
		public override int GetHashCode()
		{
			return A.XS.A((Object)this);
		}

		/// <summary>Compares two <see cref="Margins"/> objects to determine if they are equal.</summary>
		/// <returns>true if the <see cref="Margins"/> objects are the same size; otherwise, false.</returns>
		/// <param name="rMargin1">A <see cref="Margins"/> to test for equality.</param>
		/// <param name="rMargin2">A <see cref="Margins"/> to test for equality.</param>
		public static bool operator ==(Margins rMargin1, Margins rMargin2)
		{
			// Checks left first, then top and right, then bottom; the result matches Equals for
			// two Margins.
			if (rMargin1.m_nL == rMargin2.m_nL)
			{
				if (rMargin1.m_nT == rMargin2.m_nT && rMargin1.m_nR == rMargin2.m_nR)
				{
					return rMargin1.m_nB == rMargin2.m_nB;
				}
				return false;
			}
			return false;
		}

		/// <summary>Compares two <see cref="Margins"/> objects to determine if they are not equal.</summary>
		/// <returns>true if the <see cref="Margins"/> objects are not the same size; otherwise, false.</returns>
		/// <param name="rMargin1">A <see cref="Margins"/> to test for inequality.</param>
		/// <param name="rMargin2">A <see cref="Margins"/> to test for inequality.</param>
		public static bool operator !=(Margins rMargin1, Margins rMargin2)
		{
			// Exact negation of ==, short-circuiting on the first side that differs.
			if (rMargin1.m_nL == rMargin2.m_nL)
			{
				if (rMargin1.m_nT == rMargin2.m_nT && rMargin1.m_nR == rMargin2.m_nR)
				{
					return rMargin1.m_nB != rMargin2.m_nB;
				}
				return true;
			}
			return true;
		}

		/// <summary>Offsets a <see cref="Margins"/> object.</summary>
		/// <param name="offset">The number to add to/subtract from each margin.</param>
		public void Offset(int offset)
		{
			m_nL += offset;
			m_nT += offset;
			m_nR += offset;
			m_nB += offset;
		}

		/// <summary>Offsets the four margins by the specified amount.</summary>
		/// <param name="nL">The number to add/subtract to the <see cref="Left"/> margin.</param>
		/// <param name="nT">The number to add/subtract to the <see cref="Top"/> margin.</param>
		/// <param name="nR">The number to add/subtract to the <see cref="Right"/> margin.</param>
		/// <param name="nB">The number to add/subtract to the <see cref="Bottom"/> margin.</param>
		public void Offset(int nL, int nT, int nR, int nB)
		{
			m_nL += nL;
			m_nT += nT;
			m_nR += nR;
			m_nB += nB;
		}

		/// <summary>Offsets the margins by the specified <see cref="Margins"/> amount.</summary>
		/// <param name="rMargins">The <see cref="Margins"/> to offset the margins by.</param>
		public void Offset(Margins rMargins)
		{
			m_nL += rMargins.m_nL;
			m_nT += rMargins.m_nT;
			m_nR += rMargins.m_nR;
			m_nB += rMargins.m_nB;
		}

		/// <summary>Determines if all of the margins of the <see cref="Margins"/> object are set to zero.</summary>
		/// <returns>true if all the values that can be set are zero; otherwise, false.</returns>
		public bool IsEmpty()
		{
			return m_nL == 0 && m_nT == 0 && m_nR == 0 && m_nB == 0;
		}

		// Properties
		/// <summary>Gets or sets the left margin width.</summary>
		/// <returns>The left margin width.</returns>
		public int Left { get { return m_nL; }
			set { m_nL = value; } }

		/// <summary>Gets or sets the top margin width.</summary>
		/// <returns>The top margin width.</returns>
		public int Top { get { return m_nT; }
			set { m_nT = value; } }

		/// <summary>Gets or sets the right margin width.</summary>
		/// <returns>The right margin width.</returns>
		public int Right { get { return m_nR; }
			set { m_nR = value; } }

		/// <summary>Gets or sets the bottom margin width.</summary>
		/// <returns>The bottom margin width.</returns>
		public int Bottom { get { return m_nB; }
			set { m_nB = value; } }

		/// <summary>Gets the width of the left and right margins.</summary>
		/// <returns>The width of the left and right margins.</returns>
		[Browsable(false)]
		public int Width
		{
			get { return m_nL + m_nR; }
		}

		/// <summary>Gets the height of the top and bottom margins.</summary>
		/// <returns>The height of the top and bottom margins.</returns>
		[Browsable(false)]
		public int Height
		{
			get { return m_nT + m_nB; }
		}

		/// <summary>Gets the size of the margins.</summary>
		/// <returns>A <see cref="T:System.Drawing.Size"></see> that represents the size of the left and right margins and the top and bottom margins.</returns>
		[Browsable(false)]
		public Size Size
		{
			// Width and Height as one Size, e.g. (3,2,5,4) gives 8 x 6.
			get { return new Size(m_nL + m_nR, m_nT + m_nB); }
		}

		/// <summary>Gets a <see cref="Margins"/> whose four values are all zero.</summary>
		/// <returns>A <see cref="Margins"/>.</returns>
		[Browsable(false)]
		public static Margins Empty
		{
			get { return m_Empty; }
		}

		// Fields

		private static Margins m_Empty = new Margins(0, 0, 0, 0);
	}

}
