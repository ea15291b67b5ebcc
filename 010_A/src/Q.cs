/*
 * Owner-paints a native tab control, found by its handle, with the tabs along the top. QJ routes
 * paint, erase, mouse, focus and size messages to handlers. WmPaint queries the control for the
 * selected index, the tab count and each tab's rectangle and text, draws background, page border
 * and tabs into a skin buffer, and copies the changed area to the screen. The mouse handlers track
 * the cursor for the hot state, and the focus handlers invalidate the selected tab so its focus
 * text is added or removed. The page rectangle and the tab texts are cached; WM_SIZE clears the
 * first and each paint clears the second.
 */
using A;

namespace A {
	using System.Windows.Forms;
	using System;

	internal sealed class Q : a
	{
		private const int EdgeMargin = 4;
		private const int TextBufferLength = 0x40;
		private const int TextCacheSize = 0x10; // 16
		private XE skin;
		private EJ textOffset;
		private EJ mousePosition;
		private DJ displayRect;
		private string[] tabTextCache;
		private bool suppressHotTrack;
		private bool hasFocus;

		public Q(IntPtr handle) : base(handle)
		{
			// This is only the starting size; GetTabText grows the array when an index does not
			// fit.
			this.tabTextCache = new string[0x10];
			this.textOffset = new EJ(1, 1);
			this.suppressHotTrack = true;
		}

		protected override void QJ(ref N m)
		{
			switch (m.ac)
			{
				case 0xf:
					this.WmPaint(ref m);
					return;

				case 0x14:
					WmEraseBackground(ref m);
					return;

				case 0x200:
					this.WmMouseMove(ref m);
					return;

				case 0x2a3:
					this.WmMouseLeave(ref m);
					return;

				// WM_SIZE drops the cached page rectangle so it is worked out again for the new size.
				case 5:
					this.displayRect = default(DJ);
					break;

				case 7:
					this.WmSetFocus(ref m);
					return;

				case 8:
					this.WmKillFocus(ref m);
					return;
			}
			base.QJ(ref m);
		}

		private void WmPaint(ref N m)
		{
			CD.KC paintStruct;
			IntPtr hdc = CD.A(m.A, out paintStruct);
			DJ updateRect = J.M(paintStruct.fr);
			// An empty update area skips all drawing, but the paint is still ended below.
			if (updateRect.J)
			{
				DJ clientRect = J.W(m.A);
				QJ buffer = this.skin.IB(clientRect.SB);
				buffer.BB(updateRect);
				this.skin.SC(buffer, clientRect, updateRect);
				DJ pageRect = this.GetDisplayRect();
				// The border takes 4 from the page rectangle's first value and 2 from its second,
				// and adds 4 to each of the last two.
				DJ borderRect = new DJ(pageRect.IB - 4, pageRect.KB - 2, pageRect.LB + 4, pageRect.MB + 4);
				this.skin.QE(buffer, borderRect, QL.A, TabAlignment.Top);
				bool enabled = CD.yx(m.A);
				int selectedIndex = this.GetSelectedIndex();
				int tabCount = this.GetTabCount();
				// Cleared at each paint so a tab renamed since the last paint shows its new text.
				Array.Clear(this.tabTextCache, 0, this.tabTextCache.Length);
				for (int i = 0; i < tabCount; i++)
				{
					DJ tabRect = GetTabRect(i);
					// Tabs outside the update area are skipped, and the selected tab is left for
					// the end so it is drawn over its neighbors.
					if (tabRect.N(updateRect) && (selectedIndex != i))
					{
						OL state = global::A.OL.A;
						if (!enabled)
						{
							state = global::A.OL.D;
						}
						else if (!this.suppressHotTrack && (tabRect.M(this.mousePosition) && ((this.mousePosition.N >= 0) && (this.mousePosition.O >= 0))))
						{
							state = global::A.OL.B;
						}
						this.DrawTab(buffer, clientRect, tabRect, i, state);
					}
				}
				if (selectedIndex >= 0)
				{
					this.DrawTab(buffer, clientRect, GetTabRect(selectedIndex), selectedIndex, global::A.OL.C);
				}
				buffer.XB(hdc, updateRect);
			}
			CD.yq(m.A, ref paintStruct);
			// The message result is set to zero once the paint has ended.
			m.D = IntPtr.Zero;
		}

		private void WmEraseBackground(ref N m)
		{
			// Reports the background as erased without drawing, since WmPaint fills the whole
			// update area from the buffer.
			m.D = new IntPtr(1L);
		}

		private void WmSetFocus(ref N m)
		{
			base.QJ(ref m);
			this.hasFocus = true;
			int selectedIndex = this.GetSelectedIndex();
			if (selectedIndex >= 0)
			{
				CD.WB rect = J.N(GetTabRect(selectedIndex));
				// Invalidates the selected tab without erasing so the next paint adds its focus
				// text; WmKillFocus does the same to remove it.
				CD.yw(this.OJ, ref rect, false);
			}
		}

		private void WmKillFocus(ref N m)
		{
			base.QJ(ref m);
			this.hasFocus = false;
			int selectedIndex = this.GetSelectedIndex();
			if (selectedIndex >= 0)
			{
				CD.WB rect = J.N(GetTabRect(selectedIndex));
				CD.yw(this.OJ, ref rect, false);
			}
		}

		private void WmMouseMove(ref N m)
		{
			base.QJ(ref m);
			this.mousePosition = J.H(m.B);
		}

		private void WmMouseLeave(ref N m)
		{
			base.QJ(ref m);
			this.mousePosition = new EJ(-1, -1);
		}
		
		public override Object GJ {
			get { return this.skin; }
			set
			{
				this.skin = (XE) value;
				base.GJ = value;
			}
		}

		protected override void RJ(Boolean disposing)
		{
			if (disposing && !this.KJ) {
				this.skin = null;
			}
			base.RJ(disposing);
		}

		protected override void UJ(IntPtr handle) {
			base.UJ(handle);
			// Focus is read when the handle is attached, because focus messages sent before that
			// point were not seen.
			this.hasFocus = CD.ze() == OJ;
		}

		private void DrawTab(QJ buffer, DJ clientRect, DJ tabRect, int index, OL state)
		{
			if (state != global::A.OL.C)
			{
				HK edge;
				// A tab whose HB is under 4 gets HK.F, one whose LB passes the client TB less 4
				// gets HK.G, and any other gets HK.E.
				if (tabRect.HB < 4)
				{
					edge = HK.F;
				}
				else if (tabRect.LB > (clientRect.TB - 4))
				{
					edge = HK.G;
				}
				else
				{
					edge = HK.E;
				}
				this.skin.PE(buffer, tabRect, edge, state, TabAlignment.Top);
			}
			else
			{
				// The selected tab takes 2 from its first two values and adds 2 to its last two,
				// and its edge choice uses exact equality instead of the 4-pixel margin.
				tabRect = new DJ(tabRect.IB - 2, tabRect.KB - 2, tabRect.LB + 2, tabRect.MB + 2);
				HK selectedEdge;
				if (tabRect.HB == 0)
				{
					selectedEdge = HK.F;
				}
				else if (tabRect.LB == clientRect.TB)
				{
					selectedEdge = HK.G;
				}
				else
				{
					selectedEdge = HK.E;
				}
				this.skin.PE(buffer, tabRect, selectedEdge, state, TabAlignment.Top);
				// The selected tab's text rectangle is moved by P(0, -2) before the common text
				// offset is applied.
				tabRect.P(0, -2);
			}
			tabRect.P(-this.textOffset.N, -this.textOffset.O);
			string text = this.GetTabText(index);
			uint textFormat = 0x8121;
			this.skin.NC(buffer, text, tabRect, null, textFormat);
			// This second text pass runs only for the selected tab, and only while the control has
			// focus.
			if (this.hasFocus && (state == global::A.OL.C))
			{
				this.skin.PC(buffer, text, tabRect, null, textFormat);
			}
		}

		/// <summary>
		/// The adjusted page rectangle is computed once and then cached. WM_SIZE clears the
		/// cache, so a later resize computes a new value.
		/// </summary>
		private DJ GetDisplayRect()
		{
			if (!this.displayRect.I)
			{
				return this.displayRect;
			}
			DJ clientRect = J.V(this.OJ);
			CD.WB rect = J.N(clientRect);
			CD.A(this.OJ, 0x1328, 0, ref rect);
			DJ adjusted = new DJ(rect.eq, rect.er, rect.es, rect.et);
			// HB and JB are reduced by the client rectangle's HB and JB; the other values stay as
			// the control returned them.
			adjusted.HB -= clientRect.HB;
			adjusted.JB -= clientRect.JB;
			this.displayRect = adjusted;
			return adjusted;
		}

		private int GetFocusedIndex()
		{
			return CD.A(this.OJ, 0x132fu, 0, 0);
		}

		private int GetSelectedIndex()
		{
			return CD.A(this.OJ, 0x130bu, 0, 0);
		}

		private int GetTabCount()
		{
			return CD.A(this.OJ, 0x1304u, 0, 0);
		}

		private DJ GetTabRect(int index)
		{
			CD.WB rect = default(CD.WB);
			CD.A(this.OJ, 0x130a, index, ref rect);
			return new DJ(rect.eq, rect.er, rect.es, rect.et);
		}

		/// <summary>
		/// The text is read from the control once per index and then served from the cache. The
		/// cache is cleared at each paint, so later renames of a tab are seen.
		/// </summary>
		private string GetTabText(int index)
		{
			if (index >= this.tabTextCache.Length)
			{
				// For example, index 20 with a 16-slot cache grows the cache to 21 slots.
				Array.Resize(ref this.tabTextCache, index + 1);
			}
			if (this.tabTextCache[index] == null)
			{
				CD.NC item = default(CD.NC);
				item.A = 1;
				// A 64-character buffer is sent with a limit of 63, leaving room for a terminating
				// null.
				item.gc = ((char)0).ToString().PadRight(0x40, '\0');
				item.gd = 0x3f;
				CD.A(this.OJ, 0x133c, index, ref item);
				this.tabTextCache[index] = item.gc;
			}
			return this.tabTextCache[index];
		}
	}
}
