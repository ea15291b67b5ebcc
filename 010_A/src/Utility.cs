/*
 * Holds three ordered, string-keyed collections and a set of static drawing helpers. Each
 * collection pairs a Hashtable that ignores case, used for lookup, with an ArrayList that keeps
 * keys in insertion order. Every key must be in both containers, and index access always goes
 * through the list. ControlPaintAssistant lays out an image alone or beside text, paints control
 * borders edge by edge from sample colors, positions multi-line text vertically, and converts a
 * ContentAlignment into horizontal and vertical text flags. DrawImageAndDrawText returns those
 * flags, adjusted for the layout, together with the text area, so the caller can draw the text to
 * match the image placement.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace A
{

	#region StringHashtable
	/// <summary>
	/// StringHashtable
	/// </summary>
	sealed class StringHashtable : ICollection, ICloneable
	{
		/// <summary>
		/// Holds the values, with keys compared using OrdinalIgnoreCase. Add and Remove must keep
		/// it in step with lst_keys.
		/// </summary>
		private  Hashtable ht_pairs;
		/// <summary>
		/// Holds the keys in insertion order, with the casing given to Add. GetKey and the int
		/// indexer read from it.
		/// </summary>
		private  ArrayList lst_keys;

		#region Constructor

		/// <summary>
		/// Clone 
		/// this required for Clone
		/// </summary>
		/// <param name="ht"></param>
		private StringHashtable(StringHashtable ht)
		{
			// Hashtable.Clone and ArrayList.Clone are shallow copies, so the nested
			// OrderedNameValueCollection values are shared by the clone and the original.
			this.ht_pairs = (Hashtable)ht.ht_pairs.Clone();
			this.lst_keys = (ArrayList)ht.lst_keys.Clone();
		}
		
		public StringHashtable()
		{
			this.ht_pairs = new Hashtable(StringComparer.OrdinalIgnoreCase);
			this.lst_keys = new ArrayList();
		}
		#endregion

		#region ICollection Members

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		public int Count
		{
			get
			{
				return this.ht_pairs.Count;
			}
		}

		public void CopyTo(System.Array array, int index)
		{
			// Copies values in the Hashtable's internal order, not in insertion order.
			this.ht_pairs.Values.CopyTo(array, index);
		}

		public object SyncRoot
		{
			get
			{
				return null;
			}
		}

		#endregion

		#region IEnumerable Members

		public IEnumerator GetEnumerator()
		{
			// Yields DictionaryEntry pairs in Hashtable order. For insertion order, use Keys or
			// the int indexer.
			return this.ht_pairs.GetEnumerator();
		}

		#endregion

		#region ICloneable

		public object Clone()
		{
			return new StringHashtable(this);
		}
		#endregion

		#region IEnumerable Members

		[IndexerName("C")]
		public OrderedNameValueCollection this[string key]
		{
			get
			{
				// A key that is absent returns null instead of throwing.
				return (OrderedNameValueCollection)this.ht_pairs[key];
			}
		}

		[IndexerName("C")]
		public OrderedNameValueCollection this[int idx]
		{
			get
			{
				// An idx outside the key list makes ArrayList throw ArgumentOutOfRangeException.
				return(OrderedNameValueCollection)this.ht_pairs[this.lst_keys[idx]];
			}
		}

		/// <returns>key</returns>
		public string GetKey(int idx)
		{
			return (string)this.lst_keys[idx];
		}
	
		public string GetNameByIdx(int idx)
		{
			return (string)lst_keys[idx];
		}

		public void Add(string key, OrderedNameValueCollection value)
		{
			// The Hashtable goes first, so a duplicate key, including one that differs only in
			// case, throws before the list changes and both containers stay matched.
			this.ht_pairs.Add(key, value);
			this.lst_keys.Add(key);
		}

		public void Remove(string key)
		{
			this.ht_pairs.Remove(key);
			// Because Add rejects duplicates, at most one entry can match, so the loop stops at
			// the first case-insensitive match. A missing key changes nothing.
			for(int i = 0; i < lst_keys.Count; ++i)
			{
				if(lst_keys[i] != null &&
					string.Compare(key, (string)lst_keys[i], System.StringComparison.OrdinalIgnoreCase) == 0)
				{
					lst_keys.RemoveAt(i);
					break;
				}
			}
		}

		public void RemoveAt(int idx)
		{
			// The index is read before RemoveAt, because removing first would shift the list.
			this.ht_pairs.Remove(lst_keys[idx]);
			lst_keys.RemoveAt(idx);
		}

		public bool Contains(string key)
		{
			return this.ht_pairs.ContainsKey(key);
		}

		internal void Clear()
		{
			this.ht_pairs.Clear();
			lst_keys.Clear();
		}

		public ICollection Keys
		{
			get
			{
				// Returns the live list, not a copy. Changing it through a cast would break the
				// match with the Hashtable.
				return lst_keys;
			}
		}
		#endregion
		
	}
	#endregion

	#region OrderedNameValueCollection
	/// <summary>
	/// OrderedNameValueCollection
	/// </summary>
	sealed class OrderedNameValueCollection : ICollection, ICloneable
	{
		private Hashtable ht_pairs;
		private ArrayList lst_keys;

		#region Constructor

		/// <summary>
		/// Clone 
		/// this required for Clone
		/// </summary>
		/// <param name="ht"></param>
		private OrderedNameValueCollection(OrderedNameValueCollection ht)
		{
			this.ht_pairs = (Hashtable)ht.ht_pairs.Clone();
			this.lst_keys = (ArrayList)ht.lst_keys.Clone();
		}

		public OrderedNameValueCollection()
		{
			this.ht_pairs = new Hashtable(StringComparer.OrdinalIgnoreCase);
			this.lst_keys = new ArrayList();
		}
		#endregion

		#region ICollection Members

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		public int Count
		{
			get
			{
				return this.ht_pairs.Count;
			}
		}

		public void CopyTo(System.Array array, int index)
		{
			this.ht_pairs.Values.CopyTo(array, index);
		}

		public object SyncRoot
		{
			get
			{
				return null;
			}
		}

		#endregion

		#region IEnumerable Members

		public IEnumerator GetEnumerator()
		{
			return this.ht_pairs.GetEnumerator();
		}

		#endregion

		#region ICloneable

		public object Clone()
		{
			return new OrderedNameValueCollection(this);
		}
		#endregion

		#region IEnumerable Members

		[IndexerName("C")]
		public string this[string key]
		{
			get
			{
				return (string)this.ht_pairs[key];
			}
			set
			{
				// Setting an existing key keeps its position and its original casing. For example,
				// c["Color"]="red" followed by c["COLOR"]="blue" leaves one entry, "Color", with
				// the value blue. A new key is appended at the end.
				if(this.ht_pairs.ContainsKey(key))
				{
					this.ht_pairs[key] = value;
				}
				else
				{
					this.Add(key, value);
				}
			}
		}

		[IndexerName("C")]
		public string this[int idx]
		{
			get
			{
				return(string)this.ht_pairs[this.lst_keys[idx]];
			}
			set
			{
				// idx must be within lst_keys, or ArrayList throws. The value is replaced under
				// the key stored at that position.
				if(this.ht_pairs.ContainsKey(this.lst_keys[idx]))
				{
					this.ht_pairs[this.lst_keys[idx]] = value;
				}
				else
				{
					this.Add((string)lst_keys[idx], value);
				}
			}
		}

		/// <returns>key</returns>
		public string GetKey(int idx)
		{
			return (string)this.lst_keys[idx];
		}
	
		public string GetNameByIdx(int idx)
		{
			return (string)lst_keys[idx];
		}

		public void Add(string key, string value)
		{
			this.ht_pairs.Add(key, value);
			this.lst_keys.Add(key);
		}

		public void Remove(string key)
		{
			this.ht_pairs.Remove(key);
			for(int i = 0; i < lst_keys.Count; ++i)
			{
				if(lst_keys[i] != null &&
					string.Compare(key, (string)lst_keys[i], System.StringComparison.OrdinalIgnoreCase) == 0)
				{
					lst_keys.RemoveAt(i);
					break;
				}
			}
		}

		public void RemoveAt(int idx)
		{
			this.ht_pairs.Remove(lst_keys[idx]);
			lst_keys.RemoveAt(idx);
		}

		public bool Contains(string key)
		{
			return this.ht_pairs.ContainsKey(key);
		}

		internal void Clear()
		{
			this.ht_pairs.Clear();
			lst_keys.Clear();
		}

		public ICollection Keys
		{
			get
			{
				return lst_keys;
			}
		}
		#endregion
	}
	#endregion

	#region OrderedCaseInsensitiveNameValueCollection
	/// <summary>
	/// OrderedCaseInsensitiveNameValueCollection
	/// </summary>
	sealed class OrderedCaseInsensitiveNameValueCollection : ICollection, ICloneable
	{
		private Hashtable ht_pairs;
		private ArrayList lst_keys;

		#region Constructor

		/// <summary>
		/// Clone 
		/// this required for Clone
		/// </summary>
		/// <param name="ht"></param>
		private OrderedCaseInsensitiveNameValueCollection(OrderedCaseInsensitiveNameValueCollection ht)
		{
			this.ht_pairs = (Hashtable)ht.ht_pairs.Clone();
			this.lst_keys = (ArrayList)ht.lst_keys.Clone();
		}

		public OrderedCaseInsensitiveNameValueCollection()
		{
			this.ht_pairs = new Hashtable(StringComparer.OrdinalIgnoreCase);
			this.lst_keys = new ArrayList();
		}
		#endregion

		#region ICollection Members

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		public int Count
		{
			get
			{
				return this.ht_pairs.Count;
			}
		}

		public void CopyTo(System.Array array, int index)
		{
			this.ht_pairs.Values.CopyTo(array, index);
		}

		public object SyncRoot
		{
			get
			{
				return null;
			}
		}

		#endregion

		#region IEnumerable Members

		public IEnumerator GetEnumerator()
		{
			return null;
		}

		#endregion

		#region ICloneable

		public object Clone()
		{
			return new OrderedCaseInsensitiveNameValueCollection(this);
		}
		#endregion

		#region IEnumerable Members

		[IndexerName("C")]
		public string this[string key]
		{
			get
			{
				return (string)this.ht_pairs[key];
			}
			set
			{
				if(this.ht_pairs.ContainsKey(key))
				{
					this.ht_pairs[key] = value;
				}
				else
				{
					this.Add(key, value);
				}
			}
		}

		[IndexerName("C")]
		public string this[int idx]
		{
			get
			{
				return(string)this.ht_pairs[this.lst_keys[idx]];
			}
			set
			{
				if(this.ht_pairs.ContainsKey(this.lst_keys[idx]))
				{
					this.ht_pairs[this.lst_keys[idx]] = value;
				}
				else
				{
					this.Add((string)lst_keys[idx], value);
				}
			}
		}

		/// <returns>key</returns>
		public string GetKey(int idx)
		{
			return (string)this.lst_keys[idx];
		}

		public string GetNameByIdx(int idx)
		{
			return (string)lst_keys[idx];
		}

		public void Add(string key, string value)
		{
			this.ht_pairs.Add(key, value);
			this.lst_keys.Add(key);
		}

		public void Remove(string key)
		{
			this.ht_pairs.Remove(key);
			for(int i = 0; i < lst_keys.Count; ++i)
			{
				if(lst_keys[i] != null &&
					string.Compare(key, (string)lst_keys[i], System.StringComparison.OrdinalIgnoreCase) == 0)
				{
					lst_keys.RemoveAt(i);
					break;
				}
			}
		}

        public void Rename(string sourceKeyName, string destinationKeyName)
        {
            // A key that is missing, or one whose stored value is null, leaves the collection
            // unchanged.
            Object value = ht_pairs[sourceKeyName];
            if (value != null)
            {
                // The renamed entry is appended, so it moves to the last position. For example,
                // keys a,b,c with b renamed to x become a,c,x. The destination must not exist
                // already: Add would throw, and by then the source is already gone.
                Remove(sourceKeyName);
                ht_pairs.Add(destinationKeyName, value);
                lst_keys.Add(destinationKeyName);
            }
        }

		public bool Contains(string key)
		{
			return this.ht_pairs.ContainsKey(key);
		}

		/// <summary>
		/// Unlike the other two collections, this Clear is public.
		/// </summary>
		public void Clear()
		{
			this.ht_pairs.Clear();
			lst_keys.Clear();
		}

		public ICollection Keys
		{
			get
			{
				return lst_keys;
			}
		}
		#endregion
	}
	#endregion

	#region ControlPaintAssistant
	sealed class ControlPaintAssistant
	{
		/// <summary>
		/// These masks match the ContentAlignment layout. The top row is 0x1, 0x2 and 0x4, the
		/// middle row is 0x10, 0x20 and 0x40, and the bottom row is 0x100, 0x200 and 0x400.
		/// TranslateAlignment relies on this layout.
		/// </summary>
		const int  TopMask				= 0x000F;
		const int  MiddleMask			= 0x00F0;
		const int  BottomMask			= 0x0F00;
		const int  ImageSpacing			= 3;
		const int  BoundsInset			= 4;

		public ControlPaintAssistant(){}

		#region  Image

		public static void DrawImage(QJ g,Image image,DJ contentRect,ContentAlignment imageAlign,bool enabled)
		{
			// rc starts at the image's size, and GB then adjusts it against contentRect and
			// imageAlign before drawing.
			DJ rc = new DJ(image.Size);
			rc.GB(contentRect,imageAlign);

			// The Graphics object from g.T(true) is disposed when drawing ends. When enabled is
			// false, ControlPaint.DrawImageDisabled draws a grayed image on a transparent
			// background instead.
			using(Graphics ig = g.T(true))
			{
					if(enabled)
						ig.DrawImage(image,DJ.H(rc),0,0,image.Width,image.Height,GraphicsUnit.Pixel);
					else
						ControlPaint.DrawImageDisabled (ig,image,rc.HB,rc.JB,System.Drawing.Color.Transparent);
			}
		}

		public static void DrawImage(QJ g,Image image,DJ contentRect,ContentAlignment imageAlign,Padding padding,bool enabled)
		{
			// Padding.All is -1 when the sides differ. A positive value applies one uniform Q, a
			// negative value applies the four sides separately, and zero leaves the rectangle as
			// it is. For example, Padding(2) calls Q(2), while Padding(1,2,3,4) calls Q(1,2,3,4).
			int all = padding.All;

			if(all != 0)
			{
				if(all>0)
				{
					contentRect.Q(all);
				}
				else
				{
					contentRect.Q(padding.Left,padding.Top,padding.Right,padding.Bottom);
				}
			}

			DJ rc = new DJ(image.Size);
			rc.GB(contentRect,imageAlign);

			using(Graphics ig = g.T(true))
			{
				if(enabled)
					ig.DrawImage(image,DJ.H(rc),0,0,image.Width,image.Height,GraphicsUnit.Pixel);
				else
					ControlPaint.DrawImageDisabled (ig,image,rc.HB,rc.JB,System.Drawing.Color.Transparent);
			}
		}
		#endregion

		public static uint DrawImageAndDrawText(QJ g,Image image,Rectangle r,ContentAlignment imageAlign,string text,FJ font,ContentAlignment textAlign,ref DJ imageRect,
		System.Windows.Forms.TextImageRelation relation, bool enabled)
		{
			// Bits 0x1 and 0x2 are horizontal center and right. Bits 0x4 and 0x8 are vertical
			// center and bottom. The branches below change these bits so that the text sits next
			// to the image.
			uint textflag = TranslateAlignment(textAlign);

			DJ mid = DJ.H(r);
			DJ textRect = DJ.K;

			// With empty text, no layout is done: mid stays the whole of r, and only the clamping
			// below applies.
			if(text != "")
			{
				switch(relation)
				{
					case System.Windows.Forms.TextImageRelation.ImageBeforeText:
					{
						// The horizontal bits are cleared so the text is left-aligned after the
						// image plus 3 px. For example, with r=(0,0,100,20) and a 16 px image,
						// imageRect becomes (19,0,100,20) and mid becomes (0,0,16,20). imageRect
						// receives the area left for the text.
						if(IsLeftAligned(imageAlign))
						{
							textflag &= ~0x0003u;
							imageRect = new DJ(r.Left +image.Width + 3,r.Top,r.Right,r.Bottom);
							mid = new DJ(r.Left, r.Top,r.Left + image.Width,r.Bottom);
						}
						else if(IsRightAligned(imageAlign) && IsRightAligned(textAlign))
						{
							// The text is right-aligned and measured with TB. The image then ends
							// 6 px before the text's left edge. For example, if the text's left
							// edge is 60 and the image is 16 px wide, mid spans 38 to 54.
							textflag |= 0x0002u;
							textflag &= ~0x0001u;
							imageRect = new DJ(r.Left+image.Width,r.Top,r.Right,r.Bottom);
							textRect = g.TB(text,imageRect,font,textflag);
							mid = new DJ(textRect.IB - image.Width - 6,r.Top,textRect.IB - 6,r.Bottom);
						}
						else
						{
							// The text is centered and measured, and the image is placed 3 px
							// before the text's left edge.
							textflag |= 0x0001u;
							imageRect = new DJ(r.Left+image.Width,r.Top,r.Right,r.Bottom);
							textRect = g.TB(text,imageRect,font,textflag);
							mid = new DJ(textRect.IB - image.Width - 3,r.Top,textRect.IB - 3,r.Bottom);
						}
						break;
					}
					case System.Windows.Forms.TextImageRelation.ImageAboveText:
					{
						// This is the vertical version of the same layout, using bits 0x4 and 0x8.
						// The image takes a strip at the top as tall as the image.
						if(IsTopAligned(imageAlign))
						{
							textflag &= ~0x000Cu;
							imageRect = new DJ(r.Left,r.Top+image.Height,r.Right,r.Bottom);
							mid = new DJ(r.Left, r.Top,r.Right,r.Top + image.Height);
						}
						else if(IsBottomAligned(imageAlign) && IsBottomAligned(textAlign))
						{
							// The text is bottom-aligned, and the image ends 6 px above the top of
							// the measured text.
							textflag |= 0x0008u;
							textflag &= ~0x0004u;
							imageRect = new DJ(r.Left,r.Top+image.Height,r.Right,r.Bottom);
							textRect = g.TB(text,imageRect,font,textflag);
							mid = new DJ(r.Left,textRect.KB - image.Height - 6,r.Right,textRect.KB - 6);
						}
						else
						{
							// The text is centered vertically, and the image ends 3 px above the
							// text's top.
							textflag |= 0x0004u;
							imageRect = new DJ(r.Left,r.Top+image.Height,r.Right,r.Bottom);
							textRect = g.TB(text,imageRect,font,textflag);
							mid = new DJ(r.Left,textRect.KB - image.Height - 3,r.Right,textRect.KB - 3);
						}
						break;
					}
					case System.Windows.Forms.TextImageRelation.TextBeforeImage:
					{
						// The text area leaves the image's width free on the right. The image
						// begins 3 px after the measured text's right edge.
						imageRect = new DJ(r.Left,r.Top,r.Right - image.Width,r.Bottom);
						textRect = g.TB(text,imageRect,font,textflag);
						mid = new DJ(textRect.LB + 3,r.Top,r.Right,r.Bottom);
						break;
					}
					case System.Windows.Forms.TextImageRelation.TextAboveImage:
					{
						// The image begins 2 px below the bottom of the measured text, which is 3
						// minus 1.
						imageRect = new DJ(r.Left,r.Top,r.Right,r.Bottom - image.Height);
						textRect = g.TB(text,imageRect,font,textflag);
						mid = new DJ(r.Left,textRect.MB + 3 - 1,r.Right,r.Bottom);
						break;
					}
				}
			}
			// Whatever the layout, mid is clamped on every side so that it never reaches past
			// bounds, which is r after Q(4).
			DJ bounds =  DJ.H(r);
			bounds.Q(4);

			if(mid.IB < bounds.IB)
				mid.IB = bounds.IB;
			if(mid.KB < bounds.KB)
				mid.KB = bounds.KB;
			if(mid.LB > bounds.LB)
				mid.LB = bounds.LB;
			if(mid.MB > bounds.MB)
				mid.MB = bounds.MB;

			DrawImage(g,image,mid,imageAlign,enabled);

			// The caller should draw the text in imageRect with these flags, so that it matches
			// the image placement.
			return textflag;
		}


		public static void PaintControlBorder(nint handle,GJ state,
			SI[] samples,ref DJ rc,
			int paintBorder,int uPaintFlags)
		{

			// The value returned here is handed back to CD.M after all borders are drawn.
			nint dc = CD.K(handle,1);
			// Flag 0x4000 takes priority over 0x8000. Only when neither flag is set is paintBorder
			// read as an exact value in the switch.
			if( (uPaintFlags & 0x4000) !=0 )
			{
				if( (paintBorder & 0x0003)!=0 )
					DrawBorder(handle,rc,samples,IH.W,uPaintFlags);
			}
			else if( (uPaintFlags & 0x8000) !=0  )
			{
				if( (paintBorder & 0x0003)!=0 )
				{
					DrawBorder(handle,rc,samples,IH.X,uPaintFlags);

					// Between the two passes, rc is changed by P(-1,-1), so the second border set
					// is drawn on the adjusted rectangle.
					rc.P(-1,-1);
				}
				if( (paintBorder & 0x000C)!=0 )
				{
					DrawBorder(handle,rc,samples,IH.Y,uPaintFlags);
				}
			}
			else
			{
				// Only the eight listed values draw anything. Any other value, such as 0, 3 or
				// 1|2|4, draws no border in this branch.
				switch( paintBorder )
				{
					case 1:
						DrawBorder(handle,rc,samples,IH.Z,uPaintFlags);
						break;

					case 2:
						DrawBorder(handle,rc,samples,IH.AB,uPaintFlags);
						break;

					case 4:
						DrawBorder(handle,rc,samples,IH.BB,uPaintFlags);
						break;

					case 8:
						DrawBorder(handle,rc,samples,IH.CB,uPaintFlags);
						break;

					case  (1|4):
						DrawBorder(handle,rc,samples,IH.Z,uPaintFlags);
						rc.P(-1,-1);
						DrawBorder(handle,rc,samples,IH.BB,uPaintFlags);
						break;

					case  (1|8):
						DrawBorder(handle,rc,samples,IH.Z,uPaintFlags);
						rc.P(-1,-1);
						DrawBorder(handle,rc,samples,IH.CB,uPaintFlags);
						break;

					case (2|4):
						DrawBorder(handle,rc,samples,IH.AB,uPaintFlags);
						rc.P(-1,-1);
						DrawBorder(handle,rc,samples,IH.BB,uPaintFlags);
						break;

					case (2|8):
						DrawBorder(handle,rc,samples,IH.AB,uPaintFlags);
						rc.P(-1,-1);
						DrawBorder(handle,rc,samples,IH.CB,uPaintFlags);
						break;
				}
			}
			CD.M(handle,dc);

			// rc is passed by reference, so the caller receives the rectangle after the final
			// P(-1,-1). When flag 0x0800 is set, that rectangle is filled with state.H.
			rc.P(-1,-1);

			if( (uPaintFlags & 0x0800) !=0 )
			{
				CD.WB fillRect = new CD.WB(rc.IB,rc.KB,rc.LB,rc.MB);
				CD.A(handle,ref fillRect,state.H);
			}
		}

		internal static void DrawBorder(nint hWnd,DJ rc,SI[] samples,HH borders,int paintflag)
		{
			// DrawBorder works on its own copy of rc, so reducing TB and UB here only affects the
			// edges drawn below.
			rc.TB -=1;
			rc.UB-=1;

			// Each bit from 0x1 to 0x8 draws one edge, and each edge uses its own entry in
			// samples, chosen by borders.A to D. samples must have an entry at each of those
			// indices.
			if( (paintflag & 0x0001) !=0 )
			{
				CD.K(hWnd,rc.IB,rc.MB,System.IntPtr.Zero);
				CD.M(hWnd,samples[(int)borders.A].G);
				CD.X(hWnd,rc.IB,rc.KB);//left
			}

			if( ( paintflag & 0x0002) !=0 )
			{
				CD.K(hWnd,rc.IB,rc.KB,System.IntPtr.Zero);
				CD.M(hWnd,samples[(int)borders.B].G);
				CD.X(hWnd,rc.LB,rc.KB);//top
			}

			if( (paintflag & 0x0004) !=0 )
			{
				CD.K(hWnd,rc.LB,rc.KB,System.IntPtr.Zero);
				CD.M(hWnd,samples[(int)borders.C].G);
				CD.X(hWnd,rc.LB,rc.MB);//right
			}

			if( (paintflag & 0x0008) !=0 )
			{
				CD.K(hWnd,rc.LB,rc.MB,System.IntPtr.Zero);
				CD.M(hWnd,samples[(int)borders.D].G);
				// The bottom edge runs to IB-1, one pixel further than the other edges, so it
				// closes the left corner.
				CD.X(hWnd,rc.IB-1,rc.MB);//bottom
			}
		}

		public static void DrawText(nint hWnd,string text,DJ rcText,FJ htfont,
			TI foreColor,uint flag)
		{
			CD.Q(hWnd,foreColor.Z);

			// The value returned here is passed back in the final call, which restores the earlier
			// mode.
			int preMode = CD.R(hWnd,1);
			
			CD.WB rc = J.N(rcText);

			// Without bit 0x0020, the vertical bits are applied by hand. The call with bit 0x0400
			// added returns the text height, which positions rc below.
			if( (flag & 0x0020u)==0)
			{
                CD.WB rc2 = J.N(rcText);
                int height = CD.A(hWnd, text, -1, ref rc2, flag | 0x0400u);
				if( (flag & 0x0004u)!=0)
				{
					rc.eq = rcText.IB;
					rc.es = rcText.LB;
					// This centers the text vertically. For example, with a top of 10, a height of
					// 40 and text 20 tall, the text starts at 10+(40-20)/2=20. Text taller than
					// the rectangle starts at the top.
					rc.er = rcText.UB > height ?  rcText.KB + (rcText.UB- height)/2 : rcText.KB;
					rc.et = rcText.MB;
				}
				else if( (flag & 0x0008u)!=0)
				{
					// Here the text is aligned to the bottom: it starts height pixels above the
					// bottom edge, or at the top if it does not fit.
					rc.eq = rcText.IB;
					rc.es = rcText.LB;
					rc.er = rcText.UB > height ? rcText.MB - height : rcText.KB;
					rc.et = rcText.MB;
				}
				else
				{
					// With neither bit set, the rectangle is shortened to the text height, keeping
					// the top edge where it is.
					rc.eq = rcText.IB;
					rc.es = rcText.LB;
					rc.er = rcText.KB;
					rc.et = rcText.UB > height ? rcText.KB + height : rcText.MB;
				}
			}

			CD.A(hWnd,text,-1,ref rc,flag);
			CD.R(hWnd,preMode);
		}

		#region Mapping

		public static uint TranslateAlignment(ContentAlignment anchor)
		{
			uint flags = 0;
			int i = (int)anchor;
			// Worked cases: MiddleRight is 0x40, which shifts to 4 and gives 0x4|0x2=0x6.
			// BottomCenter is 0x200, which shifts to 2 and gives 0x8|0x1=0x9. TopLeft gives 0.
			if ((i & BottomMask) != 0)
			{
				i >>= 8;
				flags |= 0x0008u;
			}
			else if ((i & MiddleMask) != 0)
			{
				i >>= 4;
				flags |= 0x0004u;
			}

			if (i == 4)
				flags |= 0x0002u;
			else if (i == 2)
				flags |= 0x0001u;
			return flags;
		}

		internal static bool IsLeftAligned(ContentAlignment anchor)
		{
			return (anchor == ContentAlignment.TopLeft ||
				anchor == ContentAlignment.MiddleLeft ||
				anchor == ContentAlignment.BottomLeft);
		}
		internal static bool IsTopAligned(ContentAlignment anchor)
		{
			return (anchor == ContentAlignment.TopLeft ||
				anchor == ContentAlignment.TopCenter ||
				anchor == ContentAlignment.TopRight);
		}

		internal static bool IsRightAligned(ContentAlignment anchor)
		{
			return (anchor == ContentAlignment.TopRight ||
				anchor == ContentAlignment.MiddleRight ||
				anchor == ContentAlignment.BottomRight);
		}

		internal static bool IsBottomAligned(ContentAlignment anchor)
		{
			return (anchor == ContentAlignment.BottomLeft ||
				anchor == ContentAlignment.BottomCenter ||
				anchor == ContentAlignment.BottomRight);
		}

		internal enum AlignmentAdjust
		{
			None = 0,
			Left=1,
			Top=2,
			Right=3,
			Bottom=4
		}

		/// <summary>
		/// Moves an alignment away from the given side. Left turns the left column into the center
		/// column, and Top turns the top row into the middle row. Right and Bottom work the same
		/// way for their sides. Any other combination, including None, returns anchor unchanged.
		/// </summary>
		internal static ContentAlignment AdjustAlignment(ContentAlignment anchor, AlignmentAdjust align)
		{
			ContentAlignment ret = anchor;
			AlignmentAdjust alignType = align;
			switch (alignType)
			{
				case AlignmentAdjust.Left:
				{
					if (anchor == ContentAlignment.TopLeft)
					{
						ret = ContentAlignment.TopCenter;
					}
					else if (anchor == ContentAlignment.MiddleLeft)
					{
						ret = ContentAlignment.MiddleCenter;
					}
					else if (anchor == ContentAlignment.BottomLeft)
					{
						ret = ContentAlignment.BottomCenter;
					}
				}
					break;

				case AlignmentAdjust.Top:
				{
					if (anchor == ContentAlignment.TopLeft)
					{
						ret = ContentAlignment.MiddleLeft;
					}
					else if (anchor == ContentAlignment.TopCenter)
					{
						ret = ContentAlignment.MiddleCenter;
					}
					else if (anchor == ContentAlignment.TopRight)
					{
						ret = ContentAlignment.MiddleRight;
					}
				}
					break;

				case AlignmentAdjust.Right:
				{
					if (anchor == ContentAlignment.TopRight)
					{
						ret = ContentAlignment.TopCenter;
					}
					else if (anchor == ContentAlignment.MiddleRight)
					{
						ret = ContentAlignment.MiddleCenter;
					}
					else if (anchor == ContentAlignment.BottomRight)
					{
						ret = ContentAlignment.BottomCenter;
					}
				}
					break;

				case AlignmentAdjust.Bottom:
				{
					if (anchor == ContentAlignment.BottomLeft)
					{
						ret = ContentAlignment.MiddleLeft;
					}
					else if (anchor == ContentAlignment.BottomCenter)
					{
						ret = ContentAlignment.MiddleCenter;
					}
					else if (anchor == ContentAlignment.BottomRight)
					{
						ret = ContentAlignment.MiddleRight;
					}
				}
					break;

				default:
					break;
			}
			return ret;
		}
		#endregion
	}
	#endregion
}
