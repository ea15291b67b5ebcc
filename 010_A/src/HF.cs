/*
 * Routes paint requests for many kinds of control parts to the elements of one skin object,
 * passing each element, its bounds and an integer state to the MM and ND helpers or to the
 * graphics object's own fill and edge calls. Each explicit interface member picks an element as
 * skin.XX.E or an indexed skin.XX.F[...] entry, usually casts its own state enum to the int frame,
 * and shares private helpers for font fallback and colour choice. Three entry points, DF.RC,
 * DB.VC/DB.WC and AB.RC, turn raw part ids, state ids and flag bits into calls on those same
 * members. Each wraps its drawing in IB(), Y(hdc) and Z(hdc) on the single shared graphicsContext.
 * Boolean fields, written through write-only public properties, change font fallback, text effects
 * and glyph and caption behaviour for every later call.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using TelsaNex.Drawing;
using TelsaNex.VisualStyles;

namespace A {
	/// <summary>
	/// Every member reads through the skin field, so the instance needs a non-null skin until
	/// Dispose runs; after Dispose the skin, context and renderer fields are all null. The public
	/// setters near the end share names with interface members (NB, OB, PB and others) but write
	/// the private flags, while the explicit members such as D.NB read them back.
	/// </summary>
	internal sealed class HF : IDisposable, IE, I, JE, H, KE, LE, ME, NE, OE,
		PE, QE, RE, SE, QD, PD, TE, UE, WE, XE, G, YE, E, EB, OD, ZE, CB,
		AF, BF, CF, VE, BB, DF, EF, FF, GF, F, FB, DB, AB, D {
		private const int SmallGap = 2;
		private const int BorderGap = 2;
		private const int TextIndent = 9;
		private const int FrameGap = 2;
		private const int GlyphMinSize = 6;
		private const int TabInsetWide = 8;
		private const int TabInsetNarrow = 4;
		private const int ArrowInset = 4;
		private const int ThumbInset = 8;
		private const int ItemSpacing = 5;
		private const int BandSpacing = 5;
		private const int ButtonSpacing = 5;
		private const int CaptionSpacing = 5;
		private const int IconSpacing = 5;
		/// <summary>
		/// Upper limit on part size in AB.RC: a rectangle whose TB or UB is 0 or less, or above 3 *
		/// 1024 = 3072, is refused with result 1 before any drawing.
		/// </summary>
		private const int MaxPartSize = 3 * 1024;
		/// <summary>
		/// Only stored and returned, by DF.FF and the public FF property; nothing in this class
		/// draws with it.
		/// </summary>
		private ToolStripRenderer toolStripRenderer;
		/// <summary>
		/// Source of every element, colour and brush; set by the constructor and cleared to null by
		/// GP(true).
		/// </summary>
		private FG skin;
		/// <summary>
		/// One graphics object reused by all entry points: IB() prepares it with AB() and hands
		/// back the same instance each time, so each caller binds it with Y(hdc) and releases it
		/// with Z(hdc).
		/// </summary>
		private QJ graphicsContext;
		/// <summary>
		/// Set only by GP(true); read back through D.UB.
		/// </summary>
		private bool disposed;
		private bool customToolStrips;
		/// <summary>
		/// When true, a null font becomes FJ.L; when false, the text members with element fallback
		/// try element.RG first and use FJ.L only if that is null too.
		/// </summary>
		private bool useDefaultFont;
		/// <summary>
		/// Passed to MM.L as the effects argument; WE.UD passes it only for WK.A and false
		/// otherwise.
		/// </summary>
		private bool textEffects;
		private bool flatStyle;
		/// <summary>
		/// When false, I.WB and JE.WB skip skin elements and draw a flat edge with graphics.LB and
		/// the HC.BD value instead.
		/// </summary>
		private bool skinGlyphs;
		private bool skinScrollBars;
		private bool skinMenus;
		private bool skinTitleBar;
		private bool skinToolTips;
		private bool menuAnimation;
		private bool menuShadow;
		/// <summary>
		/// Gates the PC members of IE, I, JE and XE: when false they return without drawing.
		/// </summary>
		private bool secondaryText;
		private bool formBorders;
		private bool formCaption;
		/// <summary>
		/// Becomes true once GetBottomTabPart has written the flipped tab parts into the skin, so
		/// that copying runs once per instance.
		/// </summary>
		private bool bottomTabsPrepared;
		/// <summary>
		/// Keeps the skin and context as given and sets flag defaults: text effects, glyphs, scroll
		/// bars, title bar, menu shadow, menu animation, secondary text, form borders and caption
		/// on; default font, custom tool strips, flat style, tool tips and menus off.
		/// </summary>
		public HF( FG skin, QJ graphics ) {
			this.skin = skin;
			this.graphicsContext = graphics;
			this.customToolStrips = false;
			this.useDefaultFont = false;
			this.textEffects = true;
			this.flatStyle = false;
			this.skinTitleBar = true;
			this.skinToolTips = false;
			this.skinGlyphs = true;
			this.skinMenus = false;
			this.menuShadow = true;
			this.secondaryText = true;
			this.skinScrollBars = true;
			this.menuAnimation = true;
			this.formBorders = true;
			this.formCaption = true;
		}
		/// <summary>
		/// GP(false) changes nothing, because GP only acts when disposing is true.
		/// </summary>
		~HF() => this.GP( false );
		public void Dispose() { this.GP( true ); GC.SuppressFinalize( this ); }

		/// <summary>
		/// Drops the references to the skin, the context and the renderer and marks the instance
		/// disposed; it calls Dispose on none of them, and a second call does nothing because of
		/// the disposed check.
		/// </summary>
		internal void GP( bool disposing ) {
			if( disposing && !this.disposed ) {
				this.skin = null;
				this.graphicsContext = null;
				this.toolStripRenderer = null;
				this.disposed = true;
			}
		}
		/// <summary>
		/// Hands skin.LB.E and the state as an int frame to MM.H; I.WB and JE.WB end up here when
		/// glyph skinning is on.
		/// </summary>
		void IE.WB( QJ graphics, DJ bounds, OK state ) => MM.H( graphics, this.skin.LB.E, bounds, ( int )state );

		/// <summary>
		/// Only OK.D takes the disabled path in GetTextColor; all other states use the caller's
		/// colour rules.
		/// </summary>
		void IE.NC( QJ graphics, string text, DJ bounds, FJ font, uint format, TI color, OK state ) {
			CO element = this.skin.LB.E;
			TI textColor = this.GetTextColor( element, color, state == OK.D );
			// A font supplied by the caller always wins; only a null font is replaced.
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			MM.L( graphics, element, bounds, font, text, format, this.textEffects, textColor );
		}
		/// <summary>
		/// Resolves the font as IE.NC does, then returns ND.G's result unchanged and lets it update
		/// textBounds through the ref argument.
		/// </summary>
		uint IE.OC( QJ graphics, Image image, Rectangle imageBounds, ContentAlignment imageAlign, string text,
			FJ font, ContentAlignment textAlign, ref DJ textBounds, TextImageRelation relation,
			bool rightToLeft ) {
			CO element = this.skin.LB.E;
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			return ND.G( graphics, image, imageBounds, imageAlign, text, font, textAlign, ref textBounds,
				relation, rightToLeft );
		}

		/// <summary>
		/// Unlike IE.NC, a null font stays null here when useDefaultFont is false, and MM.S
		/// receives it as it is.
		/// </summary>
		void IE.PC( QJ graphics, string text, DJ bounds, FJ font, uint format ) {
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			}
			if( this.secondaryText ) {
				MM.S( graphics, this.skin.LB.E, bounds, text, font, format );
			}
		}
		/// <summary>
		/// Reports the CF setting of skin.LB.E; H.LC, OD.LC, CB.LC and WE.LC read CF from their own
		/// elements in the same way.
		/// </summary>
		bool IE.LC => this.skin.LB.E.CF;

		void I.MC( QJ graphics, DJ bounds, ContentAlignment alignment, PK state ) => MM.H( graphics, this.skin.NB.E, bounds, alignment, ( int )state );

		/// <summary>
		/// Same as IE.PC but on skin.NB.E, with an extra 2 passed to MM.T.
		/// </summary>
		void I.PC( QJ graphics, string text, DJ bounds, FJ font, uint format ) {
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			}
			if( this.secondaryText ) {
				MM.T( graphics, this.skin.NB.E, bounds, text, font, format, 2 );
			}
		}

		/// <summary>
		/// Two routes: with skinGlyphs off, a flat edge is drawn with graphics.LB; with it on, the
		/// PK state is folded onto four OK states and IE.WB draws skin.LB.E.
		/// </summary>
		void I.WB( QJ graphics, DJ bounds, PK state ) {
			if( !this.skinGlyphs ) {
				// States C, E, F, G, H and K use IH.EB; every other state uses IH.DB.
				switch( state ) {
				case PK.C:
				case PK.E:
				case PK.F:
				case PK.G:
				case PK.H:
				case PK.K:
					graphics.LB( bounds, IH.EB, this.skin.HC.BD );
					break;
				default:
					graphics.LB( bounds, IH.DB, this.skin.HC.BD );
					break;
				}
				return;
			}
			// Mapping: B to OK.B; A and C to OK.A; E, F, G, I, J and K to OK.C; any other state,
			// D, H and L among them, to OK.D. So PK.H gives OK.D here but IH.EB on the flat route.
			switch( state ) {
			case PK.B:
				( ( IE )this ).WB( graphics, bounds, OK.B );
				break;
			case PK.A:
			case PK.C:
				( ( IE )this ).WB( graphics, bounds, OK.A );
				break;
			case PK.E:
			case PK.F:
			case PK.G:
			case PK.I:
			case PK.J:
			case PK.K:
				( ( IE )this ).WB( graphics, bounds, OK.C );
				break;
			default:
				( ( IE )this ).WB( graphics, bounds, OK.D );
				break;
			}
		}
		/// <summary>
		/// States D, H and L count as disabled for GetTextColor; all others use the normal colour
		/// path.
		/// </summary>
		void I.NC( QJ graphics, string text, DJ bounds, FJ font, uint format, TI color,
			PK state ) {
			CO element = this.skin.NB.E;
			TI textColor;
			switch( state ) {
			case PK.D:
			case PK.H:
			case PK.L:
				textColor = this.GetTextColor( element, color, true );
				break;
			default:
				textColor = this.GetTextColor( element, color, false );
				break;
			}
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			MM.L( graphics, element, bounds, font, text, format, this.textEffects, textColor );
		}
		uint I.OC( QJ graphics, Image image, Rectangle imageBounds, ContentAlignment imageAlign,
			string text, FJ font, ContentAlignment textAlign, ref DJ textBounds,
			TextImageRelation relation, bool rightToLeft ) {
			CO element = this.skin.NB.E;
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			return ND.G( graphics, image, imageBounds, imageAlign, text, font, textAlign, ref textBounds,
				relation, rightToLeft );
		}
		/// <summary>
		/// Square whose sides both equal skin.HC.XD.
		/// </summary>
		Size I.QC => new( this.skin.HC.XD, this.skin.HC.XD );
		void JE.DD( QJ graphics, DJ bounds, ContentAlignment alignment, GL state ) => MM.H( graphics, this.skin.OB.E, bounds, alignment, ( int )state );

		void JE.PC( QJ graphics, string text, DJ bounds, FJ font, uint format ) {
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			}
			if( this.secondaryText ) {
				MM.T( graphics, this.skin.OB.E, bounds, text, font, format, 2 );
			}
		}

		/// <summary>
		/// Same two routes as I.WB, for GL states: flat edges use IH.EB for C, E, F, G and H and
		/// IH.DB otherwise; skinned drawing sends B to OK.B, A and C to OK.A, E, F and G to OK.C,
		/// and the rest to OK.D.
		/// </summary>
		void JE.WB( QJ graphics, DJ bounds, GL state ) {
			if( !this.skinGlyphs ) {
				switch( state ) {
				case GL.C:
				case GL.E:
				case GL.F:
				case GL.G:
				case GL.H:
					graphics.LB( bounds, IH.EB, this.skin.HC.BD );
					break;
				default:
					graphics.LB( bounds, IH.DB, this.skin.HC.BD );
					break;
				}
				return;
			}
			switch( state ) {
			case GL.B:
				( ( IE )this ).WB( graphics, bounds, OK.B );
				break;
			case GL.A:
			case GL.C:
				( ( IE )this ).WB( graphics, bounds, OK.A );
				break;
			case GL.E:
			case GL.F:
			case GL.G:
				( ( IE )this ).WB( graphics, bounds, OK.C );
				break;
			default:
				( ( IE )this ).WB( graphics, bounds, OK.D );
				break;
			}
		}

		void JE.NC( QJ graphics, string text, DJ bounds, FJ font, uint format, TI color,
			GL state ) {
			CO element = this.skin.OB.E;
			TI textColor;
			// Only GL.H and GL.D take the disabled colour path.
			if( state is GL.H or GL.D ) {
				textColor = this.GetTextColor( element, color, true );
			} else {
				textColor = this.GetTextColor( element, color, false );
			}
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			MM.L( graphics, element, bounds, font, text, format, this.textEffects, textColor );
		}
		uint JE.OC( QJ graphics, Image image, Rectangle imageBounds, ContentAlignment imageAlign,
			string text, FJ font, ContentAlignment textAlign, ref DJ textBounds,
			TextImageRelation relation, bool rightToLeft ) {
			CO element = this.skin.OB.E;
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			return ND.G( graphics, image, imageBounds, imageAlign, text, font, textAlign, ref textBounds,
				relation, rightToLeft );
		}
		GJ JE.AC => this.skin.HC.CD;

		Size JE.QC => new( this.skin.HC.XD, this.skin.HC.XD );

		/// <summary>
		/// Draws skin.PB.E as a frame with a text label. The frame's KB is lowered by half a font
		/// metric, the label area is kept out of the frame through a region, and the text is drawn
		/// last. With null text only the frame is drawn.
		/// </summary>
		void H.JC( QJ graphics, string text, DJ bounds, FJ font, uint format, TI color, QK state,
			GJ background ) {
			CO element = this.skin.PB.E;
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			CD.YC metrics = default;
			CD.M( graphics.JC, font.I );
			CD.A( graphics.JC, ref metrics );
			DJ frameBounds = bounds;
			// KB moves down by half of metrics.A, so 14 gives 7 (odd values round toward zero),
			// and MB is pulled in by 2.
			frameBounds.KB += metrics.A / 2;
			frameBounds.MB -= 2;
			if( text != null ) {
				// Text area is bounds with IB raised by 9 and LB lowered by 9.
				DJ textBounds = new DJ( bounds.IB + 9, bounds.KB,
					bounds.LB - 9, bounds.MB );
				// graphics.TB returns the rectangle the text takes up inside textBounds; both the
				// background fill and the region below use it.
				DJ textRect = graphics.TB( text, textBounds, font, format );
				// The optional background brush fills a DJ built from bounds.TB and textRect.UB +
				// 4, before the frame is drawn.
				if( background != null ) {
					graphics.NB( new DJ( bounds.TB,
						textRect.UB + 4 ), background );
				}
				// The region is bounds with textRect taken out. It is passed to graphics.BB around
				// the frame call, graphics.AB follows, and CD.V then frees it, so nothing keeps it
				// afterwards.
				nint region = this.CreateExcludedRegion( bounds, textRect );
				graphics.BB( region );
				MM.H( graphics, element, frameBounds, ( int )state );
				graphics.AB();
				CD.V( region );

				TI textColor;
				// QK.B is treated as disabled when choosing the text colour.
				if( state == QK.B ) {
					textColor = this.GetTextColor( element, color, true );
				} else {
					textColor = this.GetTextColor( element, color, false );
				}
				MM.L( graphics, element, textBounds, font, text, format, this.textEffects, textColor );
			} else {
				MM.H( graphics, element, frameBounds, ( int )state );
			}
		}
		void H.KC( QJ graphics, DJ bounds, QK state ) => MM.H( graphics, this.skin.PB.E, bounds, ( int )state );

		bool H.LC => this.skin.PB.E.CF;
		/// <summary>
		/// FixedSingle uses graphics.JB with HC.HF, Fixed3D uses graphics.LB with IH.S and HC.BD,
		/// and BorderStyle.None draws nothing. SE, QD, EF and FB repeat this body, while G.VB uses
		/// HC.HE.
		/// </summary>
		void KE.VB( QJ graphics, DJ bounds, BorderStyle borderStyle, OG state ) {
			if( borderStyle == BorderStyle.FixedSingle ) {
				graphics.JB( bounds, this.skin.HC.HF );
			} else if( borderStyle == BorderStyle.Fixed3D ) {
				graphics.LB( bounds, IH.S, this.skin.HC.BD );
			}
		}

		/// <summary>
		/// Colour rules like GetTextColor, except that WindowText also counts as a default colour
		/// and the fallback, when skin.MB.E.ZH has X set, is HC.JE rather than the LB element's
		/// colour.
		/// </summary>
		void KE.NC( QJ graphics, string text, DJ bounds, FJ font, uint format, TI color, OG state ) {
			CO element = this.skin.MB.E;
			TI textColor;
			// OG.B takes the disabled colour: element.AI, or HC.SE when AI.X is set.
			if( state == OG.B ) {
				if( element.AI.X ) {
					textColor = this.skin.HC.SE;
				} else {
					textColor = element.AI;
				}
			} else {
				if( color.X || color.GB == KnownColor.WindowText ||
					color.GB == KnownColor.ControlText ) {
					if( element.ZH.X ) {
						textColor = this.skin.HC.JE;
					} else {
						textColor = element.ZH;
					}
				} else if( color.FB ) {
					textColor = this.skin.HC.WC( color.GB );
				} else {
					textColor = color;
				}
			}
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			MM.L( graphics, element, bounds, font, text, format, this.textEffects, textColor );
		}
		TI LE.YB => this.skin.HC.QE;
		TI ME.XB => this.skin.HC.JE;
		TI ME.YB => this.skin.HC.QE;
		GJ ME.AC => this.skin.HC.CD;
		void NE.VB( QJ graphics, DJ bounds, PG state ) => MM.H( graphics, this.skin.SB.E, bounds, ( int )state );
		TI NE.XB => this.GetForeColor( this.skin.SB.E );
		TI NE.YB => this.GetBackColor( this.skin.SB.E, false );
		TI NE.ZB => this.GetBackColor( this.skin.SB.E, true );
		GJ NE.AC => this.GetBackBrush( this.skin.SB.E, false );
		GJ NE.BC => this.GetBackBrush( this.skin.SB.E, true );
		/// <summary>
		/// Border width from skin.SB.E: RF + 1 for BorderFill (RF 2 gives 3), 2 for Transparent, 1
		/// for any other background type. OE, PE, QE, RE, PD and BF compute the same thing from
		/// their own element, and BF also reads skin.SB.E.
		/// </summary>
		int NE.CC {
			get {
				if( this.skin.SB.E.YI == BkgrdType.BorderFill ) {
					return this.skin.SB.E.RF + 1;
				}
				if( this.skin.SB.E.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		void OE.VB( QJ graphics, DJ bounds, XK state ) => MM.H( graphics, this.skin.YB.E, bounds, ( int )state );

		int OE.CC {
			get {
				if( this.skin.YB.E.YI == BkgrdType.BorderFill ) {
					return this.skin.YB.E.RF + 1;
				}
				if( this.skin.YB.E.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		TI OE.XB => this.GetForeColor( this.skin.YB.E );
		TI OE.YB => this.GetBackColor( this.skin.YB.E, false );
		void PE.VB( QJ graphics, DJ bounds, SK state ) => MM.H( graphics, this.skin.ZB.E, bounds, ( int )state );

		/// <summary>
		/// Uses skin.ZB.F[1] for both MM.H and MM.J, with the JL state as the frame.
		/// </summary>
		void PE.ED( QJ graphics, DJ bounds, JL state ) {
			MM.H( graphics, this.skin.ZB.F[1], bounds, ( int )state );
			MM.J( graphics, this.skin.ZB.F[1], bounds, ( int )state );
		}
		TI PE.XB => this.GetForeColor( this.skin.ZB.E );
		TI PE.YB => this.GetBackColor( this.skin.ZB.E, false );
		int PE.CC {
			get {
				if( this.skin.ZB.E.YI == BkgrdType.BorderFill ) {
					return this.skin.ZB.E.RF + 1;
				}
				if( this.skin.ZB.E.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		void SE.VB( QJ graphics, DJ bounds, BorderStyle borderStyle, NG state ) {
			if( borderStyle == BorderStyle.FixedSingle ) {
				graphics.JB( bounds, this.skin.HC.HF );
			} else if( borderStyle == BorderStyle.Fixed3D ) {
				graphics.LB( bounds, IH.S, this.skin.HC.BD );
			}
		}
		void SE.SC( QJ graphics, DJ bounds, DJ clientBounds ) => graphics.NB( clientBounds, this.skin.HC.CD );
		GJ SE.AC => this.skin.HC.CD;
		/// <summary>
		/// The whole area is always drawn with frame 0 of skin.AC.E; UE and VE draw the indexed
		/// part element instead.
		/// </summary>
		void AF.KC( QJ graphics, DJ bounds ) => MM.H( graphics, this.skin.AC.E, bounds, 0 );

		void AF.UE( QJ graphics, DJ bounds, EK part, KL state ) => MM.H( graphics, this.skin.AC.F[ ( int )part ], bounds, ( int )state );

		/// <summary>
		/// The font falls back only when useDefaultFont is set; the colours passed are TI.N and
		/// HC.TE, whatever the state.
		/// </summary>
		void AF.NC( QJ graphics, string text, DJ bounds, FJ font, uint format, KL state ) {
			if( this.useDefaultFont && font == null ) {
				font = FJ.L;
			}
			MM.L( graphics, this.skin.AC.E, bounds, font, text, format, this.textEffects,
				TI.N, this.skin.HC.TE );
		}
		void AF.VE( QJ graphics, DJ bounds, EK part, LL state ) => MM.H( graphics, this.skin.AC.F[ ( int )part ], bounds, ( int )state );

		void QE.VB( QJ graphics, DJ bounds, BL state ) => MM.H( graphics, this.skin.RB.E, bounds, ( int )state );
		TI QE.XB => this.GetForeColor( this.skin.RB.E );
		TI QE.YB => this.GetBackColor( this.skin.RB.E, false );
		TI QE.ZB => this.GetBackColor( this.skin.RB.E, true );
		GJ QE.AC => this.GetBackBrush( this.skin.RB.E, false );
		GJ QE.BC => this.GetBackBrush( this.skin.RB.E, true );
		int QE.CC {
			get {
				if( this.skin.RB.E.YI == BkgrdType.BorderFill ) {
					return this.skin.RB.E.RF + 1;
				}
				if( this.skin.RB.E.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		/// <summary>
		/// States B and D pick F[1] and F[2]; either pick falls back to skin.QB.E when it is
		/// BorderFill with RF 0 or when its BF is false. Other states use skin.QB.E directly, and
		/// the frame is always 0.
		/// </summary>
		void RE.FD( QJ graphics, DJ bounds, TK state ) {
			CO element;
			if( state == TK.B ) {
				element = this.skin.QB.F[ 1 ];
				if( element.YI == BkgrdType.BorderFill && element.RF == 0 ) {
					element = this.skin.QB.E;
				}
			} else if( state == TK.D ) {
				element = this.skin.QB.F[ 2 ];
				if( element.YI == BkgrdType.BorderFill && element.RF == 0 ) {
					element = this.skin.QB.E;
				}
			} else {
				element = this.skin.QB.E;
			}
			if( !element.BF ) {
				element = this.skin.QB.E;
			}
			MM.H( graphics, element, bounds, 0 );
		}
		/// <summary>
		/// The colour argument goes straight to MM.L, without GetTextColor.
		/// </summary>
		void RE.NC( QJ graphics, string text, DJ bounds, FJ font, TI color, uint format, TK state ) {
			CO element = this.skin.QB.E;
			if( this.useDefaultFont ) {
				font ??= FJ.L;
			} else {
				font ??= element.RG ?? FJ.L;
			}
			MM.L( graphics, element, bounds, font, text, format, this.textEffects, color );
		}
		/// <summary>
		/// With a BorderFill base element of RF 2, KB moves down by 2 and LB and MB move in by 2
		/// while IB stays; F[0] is then drawn with MM.H and MM.J at the TK state.
		/// </summary>
		void RE.GD( QJ graphics, DJ bounds, TK state ) {
			CO element = this.skin.QB.E;
			if( element.YI == BkgrdType.BorderFill ) {
				bounds.KB += element.RF;
				bounds.LB -= element.RF;
				bounds.MB -= element.RF;
			}
			MM.H( graphics, this.skin.QB.F[ 0 ], bounds, ( int )state );
			MM.J( graphics, this.skin.QB.F[ 0 ], bounds, ( int )state );
		}
		void RE.PC( QJ graphics, DJ bounds ) {
		}
		int RE.HD => this.skin.HC.VD;
		int RE.CC {
			get {
				if( this.skin.QB.E.YI == BkgrdType.BorderFill ) {
					return this.skin.QB.E.RF + 1;
				}
				if( this.skin.QB.E.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		TI RE.XB => this.GetForeColor( this.skin.QB.E );
		TI RE.YB => this.GetBackColor( this.skin.QB.E, false );
		TI RE.ZB => this.GetBackColor( this.skin.QB.E, true );
		GJ RE.AC => this.GetBackBrush( this.skin.QB.E, false );
		GJ RE.BC => this.GetBackBrush( this.skin.QB.E, true );
		/// <summary>
		/// Shares skin.RB.E with QE; only the state enum differs.
		/// </summary>
		void PD.VB( QJ graphics, DJ bounds, CL state ) => MM.H( graphics, this.skin.RB.E, bounds, ( int )state );

		TI PD.XB => this.GetForeColor( this.skin.RB.E );
		TI PD.YB => this.GetBackColor( this.skin.RB.E, false );
		TI PD.ZB => this.GetBackColor( this.skin.RB.E, true );
		int PD.CC {
			get {
				if( this.skin.RB.E.YI == BkgrdType.BorderFill ) {
					return this.skin.RB.E.RF + 1;
				}
				if( this.skin.RB.E.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		void QD.VB( QJ graphics, DJ bounds, BorderStyle borderStyle, MG state ) {
			if( borderStyle == BorderStyle.FixedSingle ) {
				graphics.JB( bounds, this.skin.HC.HF );
			} else if( borderStyle == BorderStyle.Fixed3D ) {
				graphics.LB( bounds, IH.S, this.skin.HC.BD );
			}
		}
		void QD.SC( QJ graphics, DJ bounds, DJ clientBounds ) => graphics.NB( clientBounds, this.skin.HC.CD );
		TI QD.YB => this.skin.HC.QE;
		GJ QD.AC => this.skin.HC.CD;
		/// <summary>
		/// Returns early for a zero TB or UB. The frame is the state plus a per-part offset: 0 for
		/// ZJ.A, 4 for ZJ.B, none otherwise, so state 2 of ZJ.B gives frame 6. F.DC has the same
		/// body.
		/// </summary>
		void UE.ID( QJ graphics, DJ bounds, ZJ part, DL state ) {
			if( bounds.TB == 0 || bounds.UB == 0 ) {
				return;
			}
			int frame = ( int )state;
			switch( part ) {
			case ZJ.A:
				frame += 0;
				break;
			case ZJ.B:
				frame += 4;
				break;
			}
			CO element = this.skin.UB.F[ ( int )part ];
			MM.H( graphics, element, bounds, frame );
			MM.J( graphics, element, bounds, frame );
			// For ZJ.C, the gripper skin.UB.F[3] is drawn centred at the same frame only when its
			// measured TB is under bounds.TB - 4 and its UB under bounds.UB - 8. With bounds.TB
			// 12, bounds.UB 40 and a gripper of TB 6, UB 8, both tests pass (6 < 8, 8 < 32).
			if( part == ZJ.C ) {
				CO gripper = this.skin.UB.F[ 3 ];
				DJ gripperSize = MM.V( gripper );
				if( gripperSize.TB < bounds.TB - 4 && gripperSize.UB < bounds.UB - 8 ) {
					MM.H( graphics, gripper, bounds, ContentAlignment.MiddleCenter,
						frame );
				}
			}
		}

		void UE.PC( QJ graphics, DJ bounds ) {
		}
		int UE.KD => this.skin.HC.WD;
		/// <summary>
		/// Same shape as UE.ID but on skin.TB, with offsets 8 for ZJ.A and 12 for ZJ.B and with the
		/// gripper limits swapped to bounds.TB - 8 and bounds.UB - 4. F.EC has the same body.
		/// </summary>
		void TE.ID( QJ graphics, DJ bounds, ZJ part, DL state ) {
			if( bounds.TB == 0 || bounds.UB == 0 ) {
				return;
			}
			int frame = ( int )state;
			switch( part ) {
			case ZJ.A:
				frame += 8;
				break;
			case ZJ.B:
				frame += 12;
				break;
			}
			CO element = this.skin.TB.F[ ( int )part ];
			MM.H( graphics, element, bounds, frame );
			MM.J( graphics, element, bounds, frame );
			if( part == ZJ.C ) {
				CO gripper = this.skin.TB.F[ 3 ];
				DJ gripperSize = MM.V( gripper );
				if( gripperSize.TB < bounds.TB - 8 && gripperSize.UB < bounds.UB - 4 ) {
					MM.H( graphics, gripper, bounds, ContentAlignment.MiddleCenter,
						frame );
				}
			}
		}

		void TE.PC( QJ graphics, DJ bounds ) {
		}
		int TE.JD => this.skin.HC.VD;
		/// <summary>
		/// For bottom tabs, the part is swapped for its flipped copy and the state is mirrored as 4
		/// - state, so 0 becomes 4, 1 becomes 3 and 2 stays 2.
		/// </summary>
		void XE.PE( QJ graphics, DJ bounds, HK part, OL state, TabAlignment alignment ) {
			if( alignment == TabAlignment.Bottom ) {
				part = this.GetBottomTabPart( part );
				state = ( OL )( 4 - ( int )state );
			}
			MM.H( graphics, this.skin.DC.F[ ( int )part ], bounds, ( int )state );
		}

		void XE.NC( QJ graphics, string text, DJ bounds, FJ font, uint format ) {
			if( this.useDefaultFont && font == null ) {
				font = FJ.L;
			}
			MM.L( graphics, this.skin.DC.E, bounds, font, text, format, this.textEffects,
				TI.N, this.skin.HC.TE );
		}
		/// <summary>
		/// Secondary text uses skin.DC.F[4] rather than DC.E and is skipped when secondaryText is
		/// off.
		/// </summary>
		void XE.PC( QJ graphics, string text, DJ bounds, FJ font, uint format ) {
			if( this.useDefaultFont && font == null ) {
				font = FJ.L;
			}
			if( this.secondaryText ) {
				MM.S( graphics, this.skin.DC.F[ 4 ], bounds, text,
					font, format );
			}
		}
		/// <summary>
		/// Always starts from HK.I; bottom alignment turns it into HK.N.
		/// </summary>
		void XE.QE( QJ graphics, DJ bounds, QL state, TabAlignment alignment ) {
			HK part = HK.I;
			if( alignment == TabAlignment.Bottom ) {
				part = this.GetBottomTabPart( part );
			}
			MM.H( graphics, this.skin.DC.F[ ( int )part ], bounds, ( int )state );
		}
		void XE.SC( QJ graphics, DJ bounds, DJ clientBounds ) => graphics.NB( clientBounds, this.skin.HC.CD );
		bool XE.LC => false;
		private HK GetBottomTabPart( HK part ) {
			// The first call writes flipped copies of the five source parts into skin.DC.F, using
			// a 32 by 32 size; later calls only map.
			if( !this.bottomTabsPrepared ) {
				DJ sourceSize = new DJ( 32, 32 );
				this.CreateFlippedTabPart( HK.E, HK.K, DJ.H( sourceSize ) );
				this.CreateFlippedTabPart( HK.F, HK.L, DJ.H( sourceSize ) );
				this.CreateFlippedTabPart( HK.G, HK.M, DJ.H( sourceSize ) );
				this.CreateFlippedTabPart( HK.I, HK.N, DJ.H( sourceSize ) );
				this.CreateFlippedTabPart( HK.J, HK.O, DJ.H( sourceSize ) );
				this.bottomTabsPrepared = true;
			}
			switch( part ) {
			case HK.E: part = HK.K; break;
			case HK.F: part = HK.L; break;
			case HK.G: part = HK.M; break;
			case HK.I: part = HK.N; break;
			case HK.J: part = HK.O; break;
			}
			return part;
		}
		/// <summary>
		/// Fills the skin entry for targetPart with a clone of the source image turned by
		/// Rotate180FlipX and copies the source's settings onto it. If MM.U returns null the target
		/// stays as it was, though the caller still marks preparation as done.
		/// </summary>
		private void CreateFlippedTabPart( HK sourcePart, HK targetPart, Rectangle sourceSize ) {
			CO source = this.skin.DC.F[ ( int )sourcePart ];
			RJ image = MM.U( source, DJ.H( sourceSize ) );
			if( image != null ) {
				CO target = this.skin.DC.F[ ( int )targetPart ];
				// The clone is what gets turned, so the source element's own image is left as it
				// was.
				target.SG = ( RJ )image.Clone();
				target.SG.O( RotateFlipType.Rotate180FlipX );

				target.RG = source.RG;
				target.YH = source.YH;
				target.XH = source.XH;
				target.YI = source.YI;
				target.PF = source.PF;
				target.IJ = source.IJ;
				// Rebuilt with the source Bottom in the second argument and Top in the fourth, so
				// the two values trade places.
				target.TH = new( source.TH.Left, source.TH.Bottom, source.TH.Right,
					source.TH.Top );
				target.BJ = source.BJ;
				target.UH = source.UH;
				target.CF = source.CF;
				target.JI = source.JI;
			}
		}

		/// <summary>
		/// Same as the other border members, except that FixedSingle uses HC.HE instead of HC.HF.
		/// </summary>
		void G.VB( QJ graphics, DJ bounds, BorderStyle borderStyle ) {
			if( borderStyle == BorderStyle.FixedSingle ) {
				graphics.JB( bounds, this.skin.HC.HE );
			} else if( borderStyle == BorderStyle.Fixed3D ) {
				graphics.LB( bounds, IH.S, this.skin.HC.BD );
			}
		}

		/// <summary>
		/// Draws the HK.J tab part, or its bottom copy, always at frame 0.
		/// </summary>
		void G.IC( QJ graphics, DJ bounds, DJ clipBounds, PL state, TabAlignment alignment ) {
			HK part = HK.J;
			if( alignment == TabAlignment.Bottom ) {
				part = this.GetBottomTabPart( part );
			}
			MM.H( graphics, this.skin.DC.F[ ( int )part ], bounds, 0 );
		}
		TI G.YB => this.skin.HC.QE;
		GJ G.AC => this.skin.HC.CD;
		/// <summary>
		/// Uses skin.RB.E at frame 0, whatever the state.
		/// </summary>
		void E.VB( QJ graphics, DJ bounds, TL state ) => MM.H( graphics, this.skin.RB.E, bounds, 0 );

		void E.WB( QJ graphics, DJ bounds, JK part, UL state ) {
			CO element = this.skin.VB.F[ ( int )part ];
			MM.H( graphics, element, bounds, ( int )state );
			MM.J( graphics, element, bounds, ( int )state );
		}
		TI E.XB => this.GetForeColor( this.skin.VB.E );
		TI E.YB => this.GetBackColor( this.skin.VB.E, false );
		TI E.ZB => this.GetBackColor( this.skin.VB.E, true );
		GJ E.AC => this.GetBackBrush( this.skin.VB.E, false );
		GJ E.BC => this.GetBackBrush( this.skin.VB.E, true );
		/// <summary>
		/// Returns skin.VB.E.RF as it is, with no +1 and no check of the background type.
		/// </summary>
		int E.CC => this.skin.VB.E.RF;
		void YE.RE( QJ graphics, DJ bounds, YJ part, FL state ) => MM.H( graphics, this.skin.BC.F[ ( int )part ], bounds, ( int )state );

		/// <summary>
		/// Draws one element over bounds, or, when the settings element's AG is nonzero, repeats it
		/// in chunks of size ZF separated by AG.
		/// </summary>
		void YE.SE( QJ graphics, DJ bounds, YJ part, FL state ) {
			CO element = this.skin.BC.F[ ( int )part ];
			CO settings = this.skin.BC.E;
			// AG of 0 means no chunking: a single MM.H call over the whole bounds.
			if( settings.AG == 0 ) {
				MM.H( graphics, element, bounds, ( int )state );
				return;
			}
			if( part == YJ.C ) {
				// Chunk count is bounds.TB / (ZF + AG) + 1, and each step adds chunk.TB + AG to
				// HB. With TB 100, ZF 8 and AG 2 that is 11 chunks 10 apart, the last starting at
				// offset 100.
				int count = bounds.TB / ( settings.ZF + settings.AG ) + 1;
				DJ chunk = new( bounds.OB, settings.ZF, bounds.UB );
				for( int i = 0; i < count; i++ ) {
					MM.H( graphics, element, chunk, ( int )state );
					chunk.HB += chunk.TB + settings.AG;
				}
			} else {
				// Other parts repeat the same chunking along UB, stepping JB by chunk.UB + AG.
				int count = bounds.UB / ( settings.ZF + settings.AG ) + 1;
				DJ chunk = new( bounds.OB, bounds.TB, settings.ZF );
				for( int i = 0; i < count; i++ ) {
					MM.H( graphics, element, chunk, ( int )state );
					chunk.JB += chunk.UB + settings.AG;
				}
			}
		}
		/// <summary>
		/// ZF raised to at least 6, plus AG: ZF 4 and AG 2 give 8, while ZF 10 and AG 2 give 12.
		/// </summary>
		int YE.TE => Math.Max( 6, this.skin.BC.E.ZF ) + this.skin.BC.E.AG;

		/// <summary>
		/// Reads skin.BC.F[0] and, unlike the other CC members, returns RF for BorderFill without
		/// adding 1.
		/// </summary>
		int YE.CC {
			get {
				CO element = this.skin.BC.F[ 0 ];
				if( element.YI == BkgrdType.BorderFill ) {
					return element.RF;
				}
				if( element.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		void EB.KC( QJ graphics, DJ bounds, HL state ) => MM.H( graphics, this.skin.XB.E, bounds, ( int )state );

		void EB.XC( QJ graphics, DJ bounds, AK part, HL state ) => MM.H( graphics, this.skin.XB.F[ ( int )part ], bounds, ( int )state );

		/// <summary>
		/// BK.A anchors skin.XB.F[2] at BottomRight and every other state at BottomLeft.
		/// </summary>
		void EB.YC( QJ graphics, DJ bounds, BK state ) {
			if( state == BK.A ) {
				MM.H( graphics, this.skin.XB.F[ 2 ], bounds, ContentAlignment.BottomRight,
					( int )state );
			} else {
				MM.H( graphics, this.skin.XB.F[ 2 ], bounds, ContentAlignment.BottomLeft,
					( int )state );
			}
		}

		void EB.NC( QJ graphics, string text, DJ bounds, FJ font, uint format ) {
			if( this.useDefaultFont && font == null ) {
				font = FJ.L;
			}
			MM.L( graphics, this.skin.XB.E, bounds, font, text, format, this.textEffects,
				TI.N, this.skin.HC.TE );
		}
		/// <summary>
		/// Measures instead of drawing: resolves the font (FJ.L with useDefaultFont, else MM.N of
		/// skin.XB.E) and returns graphics.TB's rectangle.
		/// </summary>
		DJ EB.ZC( QJ graphics, string text, DJ bounds, FJ font, uint format ) {
			if( this.useDefaultFont && font == null ) {
				font = FJ.L;
			}
			font ??= MM.N( this.skin.XB.E );
			return graphics.TB( text, bounds, font, format );
		}

		void OD.VB( QJ graphics, DJ bounds, GH edge ) => graphics.LB( bounds, IH.P( edge ), this.skin.HC.BD );

		void OD.KC( QJ graphics, DJ bounds, ML state ) => MM.H( graphics, this.skin.WB.E, bounds, ( int )state );

		void OD.AD( QJ graphics, DJ bounds, CK part, ML state ) => MM.H( graphics, this.skin.WB.F[ ( int )part ], bounds, ( int )state );

		/// <summary>
		/// Only CK.D gets the second MM.J pass, and that pass reads skin.WB.F[3] rather than
		/// F[(int)part].
		/// </summary>
		void OD.WB( QJ graphics, DJ bounds, CK part, NL state ) {
			MM.H( graphics, this.skin.WB.F[ ( int )part ], bounds, ( int )state );
			if( part == CK.D ) {
				MM.J( graphics, this.skin.WB.F[ 3 ], bounds, ( int )state );
			}
		}

		void OD.NC( QJ graphics, string text, DJ bounds, CK part, FJ font, uint format,
			NL state ) {
			if( this.useDefaultFont && font == null ) {
				font = FJ.L;
			}
			MM.L( graphics, this.skin.WB.F[ ( int )part ], bounds, font, text, format, this.textEffects,
				TI.N, this.skin.HC.TE );
		}
		Margins OD.BD( CK part ) => this.skin.WB.F[ ( int )part ].UH;
		TI OD.YB => this.skin.HC.QE;
		GJ OD.AC => this.skin.HC.CD;
		GJ OD.CD => this.skin.HC.XC( CH.EB );
		bool OD.LC( CK part ) => this.skin.WB.F[ ( int )part ].CF;
		TI ZE.YB => this.skin.HC.FF;
		GJ ZE.AC => this.skin.HC.XC( CH.EB );

		void CB.TC( QJ graphics, DJ bounds, IK part, RL state ) => MM.H( graphics, this.skin.CC.F[ ( int )part ], bounds, ( int )state );

		void CB.UC( QJ graphics, DJ bounds, IK part, SL state ) => MM.H( graphics, this.skin.CC.F[ ( int )part ], bounds, ( int )state );

		/// <summary>
		/// Uses skin.CC.E.BI unless its X is set, then HC.QE; CB.AC chooses between CC.E.XE() and
		/// HC.CD in the same way.
		/// </summary>
		TI CB.YB {
			get {
				if( !this.skin.CC.E.BI.X ) {
					return this.skin.CC.E.BI;
				}
				return this.skin.HC.QE;
			}
		}
		GJ CB.AC {
			get {
				if( !this.skin.CC.E.BI.X ) {
					return this.skin.CC.E.XE();
				}
				return this.skin.HC.CD;
			}
		}
		bool CB.LC( IK part ) => this.skin.CC.F[ ( int )part ].CF;
		/// <summary>
		/// Adds 12 to the state and draws skin.TB.F[1]; CF.CF adds 8 and draws skin.TB.F[0]. These
		/// are the offsets TE.ID adds for ZJ.B and ZJ.A.
		/// </summary>
		void CF.BF( QJ graphics, DJ bounds, UL state ) {
			int frame = ( int )state;
			frame += 12;
			CO element = this.skin.TB.F[ 1 ];
			MM.H( graphics, element, bounds, frame );
			MM.J( graphics, element, bounds, frame );
		}

		void CF.CF( QJ graphics, DJ bounds, UL state ) {
			int frame = ( int )state;
			frame += 8;
			CO element = this.skin.TB.F[ 0 ];
			MM.H( graphics, element, bounds, frame );
			MM.J( graphics, element, bounds, frame );
		}
		GJ CF.AC => this.skin.HC.XC( CH.C );
		void F.VB( QJ graphics, DJ bounds, GH edge ) => graphics.LB( bounds, IH.P( edge ), this.skin.HC.BD );

		void F.DC( QJ graphics, DJ bounds, ZJ part, DL state ) {
			if( bounds.TB == 0 || bounds.UB == 0 ) {
				return;
			}
			int frame = ( int )state;
			switch( part ) {
			case ZJ.A:
				frame += 0;
				break;
			case ZJ.B:
				frame += 4;
				break;
			}
			CO element = this.skin.UB.F[ ( int )part ];
			MM.H( graphics, element, bounds, frame );
			MM.J( graphics, element, bounds, frame );
			if( part == ZJ.C ) {
				CO gripper = this.skin.UB.F[ 3 ];
				DJ gripperSize = MM.V( gripper );
				if( gripperSize.TB < bounds.TB - 4 && gripperSize.UB < bounds.UB - 8 ) {
					MM.H( graphics, gripper, bounds, ContentAlignment.MiddleCenter,
						frame );
				}
			}
		}
		void F.EC( QJ graphics, DJ bounds, ZJ part, DL state ) {
			if( bounds.TB == 0 || bounds.UB == 0 ) {
				return;
			}
			int frame = ( int )state;
			switch( part ) {
			case ZJ.A:
				frame += 8;
				break;
			case ZJ.B:
				frame += 12;
				break;
			}
			CO element = this.skin.TB.F[ ( int )part ];
			MM.H( graphics, element, bounds, frame );
			MM.J( graphics, element, bounds, frame );
			if( part == ZJ.C ) {
				CO gripper = this.skin.TB.F[ 3 ];
				DJ gripperSize = MM.V( gripper );
				if( gripperSize.TB < bounds.TB - 8 && gripperSize.UB < bounds.UB - 4 ) {
					MM.H( graphics, gripper, bounds, ContentAlignment.MiddleCenter,
						frame );
				}
			}
		}
		/// <summary>
		/// Fills bounds with HC.CD first, then draws skin.FC.F[25] over it at the GK state; the
		/// overload below only fills.
		/// </summary>
		void F.FC( QJ graphics, DJ bounds, GK state ) {
			graphics.NB( bounds, this.skin.HC.CD );
			MM.H( graphics, this.skin.FC.F[ 25 ], bounds, ( int )state );
		}

		void F.FC( QJ graphics, DJ bounds ) => graphics.NB( bounds, this.skin.HC.CD );

		int F.GC => this.skin.HC.VD;
		int F.HC => this.skin.HC.WD;
		void BB.SC( QJ graphics, DJ bounds, DJ clientBounds ) => graphics.NB( clientBounds, this.skin.HC.CD );

		TI BB.YB => this.skin.HC.QE;
		GJ BB.AC => this.skin.HC.CD;
		void VE.LD( QJ graphics, DJ bounds, VL state ) => graphics.NB( bounds, this.skin.HC.XC( CH.EB ) );

		/// <summary>
		/// WL.B picks the CH.N brush and every other state CH.EB.
		/// </summary>
		void VE.MD( QJ graphics, MK item, DJ bounds, WL state ) {
			GJ brush;
			if( state != WL.B ) {
				brush = this.skin.HC.XC( CH.EB );
			} else {
				brush = this.skin.HC.XC( CH.N );
			}
			graphics.NB( bounds, brush );
		}
		/// <summary>
		/// Colours by state: WL.A uses HC.IE, WL.B uses HC.PE and the others HC.SE. The font is
		/// always FJ.J, the same one VE.OD reports.
		/// </summary>
		void VE.ND( QJ graphics, MK item, DJ bounds, string text, uint format, WL state ) {
			TI textColor;
			if( state == WL.A ) {
				textColor = this.skin.HC.IE;
			} else if( state == WL.B ) {
				textColor = this.skin.HC.PE;
			} else {
				textColor = this.skin.HC.SE;
			}
			graphics.SB( text, bounds, FJ.J, textColor, format );
		}
		FJ VE.OD => FJ.J;
		bool VE.PD => this.skin.HC.KD;
		void BF.VB( QJ graphics, DJ bounds, UK state ) => MM.H( graphics, this.skin.EC.E, bounds, ( int )state );

		/// <summary>
		/// Like RE.GD but on skin.EC, and the bounds are pulled in only when VH.T is also true.
		/// </summary>
		void BF.GD( QJ graphics, DJ bounds, VK state ) {
			CO element = this.skin.EC.E;
			if( element.YI == BkgrdType.BorderFill && VH.T ) {
				bounds.KB += element.RF;
				bounds.LB -= element.RF;
				bounds.MB -= element.RF;
			}
			MM.H( graphics, this.skin.EC.F[ 0 ], bounds, ( int )state );
			MM.J( graphics, this.skin.EC.F[ 0 ], bounds, ( int )state );
		}
		/// <summary>
		/// Draws with the skin.QB.E element, with UK.B picking HC.SE and all other states HC.JE;
		/// the font is passed on as given.
		/// </summary>
		void BF.NC( QJ graphics, string text, DJ bounds, FJ font, uint format, UK state ) {
			TI textColor;
			if( state == UK.B ) {
				textColor = this.skin.HC.SE;
			} else {
				textColor = this.skin.HC.JE;
			}
			MM.L( graphics, this.skin.QB.E, bounds, font, text, format, this.textEffects,
				textColor, this.skin.HC.TE );
		}
		GJ BF.BC => this.skin.HC.CD;
		TI BF.WE => this.skin.HC.TE;
		TI BF.XE => this.skin.HC.GE;
		TI BF.YE => this.skin.HC.DE;
		TI BF.ZE => this.skin.HC.KE;
		TI BF.AF => this.skin.HC.SE;
		int BF.CC {
			get {
				if( this.skin.SB.E.YI == BkgrdType.BorderFill ) {
					return this.skin.SB.E.RF + 1;
				}
				if( this.skin.SB.E.YI == BkgrdType.Transparent ) {
					return 2;
				}
				return 1;
			}
		}
		/// <summary>
		/// Takes a part class handle with one-based part and state ids and draws through the
		/// matching interface member. The handle is compared with the F values of AO.I, AO.X and
		/// AO.U. Any other class, and any part not matched within these, draws nothing, and there
		/// is no return value.
		/// </summary>
		void DF.RC( IntPtr partClass, nint hdc, int partId, int stateId, DJ bounds ) {
			// Part and state become zero-based: partId 3 gives part 2, and partId 0 gives -1,
			// which the X and U branches send to their KC members.
			int part = partId - 1;
			int state = stateId - 1;
			if( partClass == AO.I.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				// Part 0 goes to IE.WB, 2 to I.MC and 1 to JE.DD, each with the zero-based state
				// cast to that member's enum; other parts only bind and release the context.
				switch( part ) {
				case 0:
					( ( IE )this ).WB( graphics, bounds, ( OK )state );
					break;
				case 2:
					( ( I )this ).MC( graphics, bounds,
						ContentAlignment.MiddleCenter, ( PK )state );
					break;
				case 1:
					( ( JE )this ).DD( graphics, bounds,
						ContentAlignment.MiddleCenter, ( GL )state );
					break;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.X.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				if( part == -1 ) {
					( ( OD )this ).KC( graphics, bounds, ML.A );
				} else {
					CK headerPart = ( CK )part;
					// CK.E and CK.F go to AD with ML.A and leave the incoming state out; other
					// parts go to OD.WB with the state cast to NL.
					if( headerPart == CK.E || headerPart == CK.F ) {
						( ( OD )this ).AD( graphics, bounds,
							headerPart, ML.A );
					} else {
						( ( OD )this ).WB( graphics, bounds,
							headerPart, ( NL )state );
					}
				}
				graphics.Z( hdc );
			} else if( partClass == AO.U.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				if( part == -1 ) {
					( ( EB )this ).KC( graphics, bounds, HL.A );
				}
				graphics.Z( hdc );
			}
		}
		bool DF.PD => this.customToolStrips;
		TI DF.DF => this.skin.HC.FE;
		TI DF.EF => this.skin.HC.GF;
		ToolStripRenderer DF.FF => this.toolStripRenderer;
		void EF.VB( QJ graphics, DJ bounds, BorderStyle borderStyle ) {
			if( borderStyle == BorderStyle.FixedSingle ) {
				graphics.JB( bounds, this.skin.HC.HF );
			} else if( borderStyle == BorderStyle.Fixed3D ) {
				graphics.LB( bounds, IH.S, this.skin.HC.BD );
			}
		}
		void EF.GF( QJ graphics, DJ bounds, KL state ) => MM.H( graphics, this.skin.AC.F[ 0 ], bounds, ( int )state );

		void EF.HF( QJ graphics, DJ bounds, KL state ) => MM.H( graphics, this.skin.AC.F[ 1 ], bounds, ( int )state );

		TI EF.IF => this.skin.HC.GE;
		TI EF.YB => this.skin.HC.GE;
		TI EF.JF => this.skin.HC.NE;
		TI EF.KF => this.skin.HC.DE;
		TI EF.LF => this.skin.HC.KE;
		TI EF.MF => this.skin.HC.JE;
		TI EF.NF => this.skin.HC.QE;
		TI EF.OF => this.skin.HC.QE;
		TI EF.PF => this.skin.HC.TE;
		TI EF.QF => this.skin.HC.BF;
		TI EF.RF => this.skin.HC.QE;
		TI EF.SF => this.skin.HC.JE;
		TI EF.TF => this.skin.HC.DE;
		TI EF.UF => this.skin.HC.KE;
		TI EF.VF => this.skin.HC.OE;
		TI EF.WF => this.skin.HC.PE;
		GJ EF.AC => this.skin.HC.CD;
		TI FF.YB => this.skin.HC.QE;
		TI FF.XF => this.skin.HC.TE;
		TI FF.YF => this.skin.HC.QE;
		TI FF.ZF => this.skin.HC.TE;
		TI FF.AG => this.skin.HC.QE;
		TI FF.BG => this.skin.HC.TE;
		TI FF.CG => this.skin.HC.QE;
		TI FF.DG => this.skin.HC.GE;
		TI FF.EG => this.skin.HC.JE;
		/// <summary>
		/// MM.H always runs; the second MM.J pass is made only for parts P, V, T and X.
		/// </summary>
		void WE.QD( QJ graphics, DJ bounds, FK part, WK state ) {
			CO element = this.skin.FC.F[ ( int )part ];
			MM.H( graphics, element, bounds, ( int )state );
			switch( part ) {
			case FK.P:
			case FK.V:
			case FK.T:
			case FK.X:
				MM.J( graphics, element, bounds, ( int )state );
				break;
			}
		}

		/// <summary>
		/// Calls MM.K instead of MM.H for the indexed skin.FC element.
		/// </summary>
		void WE.RD( QJ graphics, DJ bounds, FK part, WK state ) {
			CO element = this.skin.FC.F[ ( int )part ];
			MM.K( graphics, element, bounds, ( int )state );
		}

		void WE.VD( QJ graphics, DJ bounds, FK part, ZK state ) {
			CO element = this.skin.FC.F[ ( int )part ];
			MM.H( graphics, element, bounds, ( int )state );
			MM.J( graphics, element, bounds, ( int )state );
		}

		/// <summary>
		/// When skin.KB is false, skin.FC.F[20] is drawn with its own margins. Otherwise its UH is
		/// swapped for skin.FC.F[14].UH during the two draw calls and then put back, so the shared
		/// element ends with its own margins again.
		/// </summary>
		void WE.WD( QJ graphics, DJ bounds, ZK state ) {
			CO element = this.skin.FC.F[ 20 ];
			if( !this.skin.KB ) {
				MM.H( graphics, element, bounds, ( int )state );
				MM.J( graphics, element, bounds, ( int )state );
				return;
			}
			Margins borrowedMargins = this.skin.FC.F[ 14 ].UH;
			Margins ownMargins = this.skin.FC.F[ 20 ].UH;
			element.UH = borrowedMargins;
			MM.H( graphics, element, bounds, ( int )state );
			MM.J( graphics, element, bounds, ( int )state );
			element.UH = ownMargins;
		}
		void WE.SC( QJ graphics, DJ bounds, DJ clientBounds ) => graphics.NB( clientBounds, this.skin.HC.CD );

		void WE.SD( QJ graphics, DJ bounds, GH edge ) => graphics.LB( bounds, IH.P( edge ), this.skin.HC.BD );

		/// <summary>
		/// A null icon draws nothing. Otherwise CD.B is called on graphics.JC at bounds.HB and
		/// bounds.JB + 2, with icon.B and the fixed values 16, 16, 0, IntPtr.Zero and 3.
		/// </summary>
		void WE.TD( QJ graphics, DJ bounds, LN icon, WK state ) {
			if( icon != null ) {
				CD.B( graphics.JC, bounds.HB, bounds.JB + 2, icon.B,
					16, 16, 0, IntPtr.Zero, 3 );
			}
		}

		/// <summary>
		/// Draws caption text for an FK part. It picks the font by part and the colour by state,
		/// builds a format word from the element's DJ alignment, and then draws into textBounds.
		/// </summary>
		void WE.UD( QJ graphics, DJ bounds, DJ textBounds, FK part, string text, WK state ) {
			CO element = this.skin.FC.F[ ( int )part ];
			// FK.A uses HC.ED, and every other part uses HC.FD.
			FJ font = part == FK.A ? this.skin.HC.ED : this.skin.HC.FD;
			TI textColor;
			// For WK.A the colour falls through element.ZH, then element.ZE.ZH, then HC.KE, taking
			// the first whose X is not set; every other state uses HC.UE.
			if( state == WK.A ) {
				textColor = element.ZH;
				if( textColor.X ) {
					textColor = element.ZE.ZH;
					if( textColor.X ) {
						textColor = this.skin.HC.KE;
					}
				}
			} else {
				textColor = this.skin.HC.UE;
			}
			// A fixed set of format bits plus one alignment value: nothing for DJ 0 or Undefined,
			// 0x0001 for Center, and 0x0002 for any other value.
			uint format = 0x0004 | 0x0020 | 0x0100 | 0x0800 | 0x8000;
			if( ( element.DJ == 0 || element.DJ ==
				ContentAlign.Undefined ) ) {
				format |= 0x0000;
			} else if( element.DJ == ContentAlign.Center ) {
				format |= 0x0001;
			} else {
				format |= 0x0002;
			}
			// This clears the element's margins before drawing the caption, so the text is laid
			// out across the whole of textBounds. The margins are put back after drawing.
			Margins ownMargins = element.UH;
			element.UH = Margins.Empty;
			// Effects follow the textEffects flag for WK.A only; other states always draw without
			// them.
			bool effects = state == WK.A ? this.textEffects : false;
			MM.L( graphics, element, textBounds, font, text, format, effects, textColor );
			element.UH = ownMargins;
		}
		DJ WE.XD( FK part, DJ bounds ) {
			CO element = this.skin.FC.F[ ( int )part ];
			return MM.W( element, bounds );
		}
		bool WE.NE => this.formBorders;
		bool WE.OE => this.formCaption;
		bool WE.ZD => this.menuShadow;
		bool WE.AE => this.menuAnimation;
		Margins WE.LE => this.skin.FC.F[ 0 ].VH;
		Margins WE.ME => this.skin.FC.F[ 0 ].UH;
		int WE.BE => this.skin.HC.MD;
		int WE.CE => this.skin.HC.ND;
		/// <summary>
		/// Size of one frame of skin.FC.F[17]'s image: when IJ is default, DB is divided by PF,
		/// otherwise CB is. CB 20, DB 60 and PF 3 give 20 by 20 in the first case.
		/// </summary>
		Size WE.DE {
			get {
				CO element = this.skin.FC.F[ 17 ];
				if( element.SG != null ) {
					if( element.IJ == default ) {
						return new( element.SG.CB, element.SG.DB / element.PF );
					}
					return new( element.SG.CB / element.PF, element.SG.DB );
				}
				// With no image, a square of HC.MD - 4 on each side, so MD 22 gives 18 by 18.
				return new( this.skin.HC.MD - 4,
					this.skin.HC.MD - 4 );
			}
		}
		bool WE.EE => this.skin.KB;
		int WE.FE => this.skin.HC.PD;
		int WE.GE => this.skin.HC.OD;
		int WE.HE => this.skin.HC.SD;
		int WE.IE => this.skin.HC.QD;
		/// <summary>
		/// Same frame-size rule as WE.DE but on skin.FC.F[18], written with the IJ test reversed,
		/// and falling back to HC.SD - 4.
		/// </summary>
		Size WE.JE {
			get {
				CO element = this.skin.FC.F[ 18 ];
				if( element.SG != null ) {
					if( element.IJ != default ) {
						return new( element.SG.CB / element.PF, element.SG.DB );
					}
					return new( element.SG.CB, element.SG.DB / element.PF );
				}
				return new( this.skin.HC.SD - 4,
					this.skin.HC.SD - 4 );
			}
		}
		int WE.KE => SystemInformation.MenuHeight;
		/// <summary>
		/// skin.FC.F[0].JI unless its X is set, in which case TI.R.
		/// </summary>
		TI WE.YD {
			get {
				if( !this.skin.FC.F[ 0 ].JI.X ) {
					return this.skin.FC.F[ 0 ].JI;
				}
				return TI.R;
			}
		}
		/// <summary>
		/// skin.FC.E.BI unless its X is set, then HC.QE; WE.AC makes the matching choice between
		/// FC.E.XE() and HC.CD.
		/// </summary>
		TI WE.YB {
			get {
				if( !this.skin.FC.E.BI.X ) {
					return this.skin.FC.E.BI;
				}
				return this.skin.HC.QE;
			}
		}
		GJ WE.AC {
			get {
				if( !this.skin.FC.E.BI.X ) {
					return this.skin.FC.E.XE( );
				}
				return this.skin.HC.CD;
			}
		}
		bool WE.LC( FK part ) => this.skin.FC.F[ ( int )part ].CF;

		TI GF.YB => this.skin.HC.IF;

		GJ GF.AC => this.skin.HC.XC( CH.M );

		void FB.VB( QJ graphics, DJ bounds, BorderStyle borderStyle ) {
			if( borderStyle == BorderStyle.FixedSingle ) {
				graphics.JB( bounds, this.skin.HC.HF );
			} else if( borderStyle == BorderStyle.Fixed3D ) {
				graphics.LB( bounds, IH.S, this.skin.HC.BD );
			}
		}

		/// <summary>
		/// Copies rect's four fields into a DJ and lets ND.H work on it with HC.CD and HC.AD. The
		/// result is written back into rect only when flag 0x2000 is set, and the method always
		/// returns true.
		/// </summary>
		bool DB.VC( nint hdc, ref CD.WB rect, int edge, int flags ) {
			DJ bounds = new( rect.eq, rect.er, rect.es, rect.et );
			ND.H( hdc, this.skin.HC.CD, this.skin.HC.AD, ref bounds, edge, flags );
			if( ( flags & 0x2000 ) != 0 ) {
				rect.eq = bounds.IB;
				rect.er = bounds.KB;
				rect.es = bounds.LB;
				rect.et = bounds.MB;
			}
			return true;
		}
		/// <summary>
		/// Handles a request of a given type with flag bits: types 4 and 3 are drawn, and any other
		/// type returns false. The low byte of flags selects the kind, and the 0x1000, 0x0200 and
		/// 0x0100 bits pick a state.
		/// </summary>
		bool DB.WC( nint hdc, ref CD.WB rect, int type, int flags ) {
			DJ bounds = new( rect.eq, rect.er, rect.es, rect.et );
			QJ graphics = this.IB();
			graphics.Y( hdc );
			bool handled = true;
			int kind = flags & 0xFF;
			if( type == 4 ) {
				// Unless flag 0x0800 is set, the area is first filled with HC.CD.
				if( ( flags & 0x0800 ) == 0 ) {
					graphics.NB( bounds, this.skin.HC.CD );
				}
				// Kind 0 goes to I.MC. State priority is 0x1000 (PK.B), then 0x0200 (PK.C), then
				// 0x0100 (PK.D), else PK.A.
				if( kind == 0 ) {
					PK checkState = PK.A;
					if( ( flags & 0x1000 ) != 0 ) {
						checkState = PK.B;
					} else if( ( flags & 0x0200 ) != 0 ) {
						checkState = PK.C;
					} else if( ( flags & 0x0100 ) != 0 ) {
						checkState = PK.D;
					}
					// Flag 0x0400 adds 4 to the chosen state, so 0x0200 | 0x0400 yields the state
					// four above PK.C.
					if( ( flags & 0x0400 ) != 0 ) {
						checkState = ( PK )( ( int )checkState + 4 );
					}
					( ( I )this ).MC( graphics, bounds,
						ContentAlignment.MiddleCenter, checkState );
				} else if( ( kind & 0x10 ) != 0 ) {
					// Kinds with bit 0x10 go to IE.WB, tested before bit 0x04, so kind 0x14 takes
					// this path. Here 0x0200 is tested before 0x1000, the reverse of the other two
					// paths.
					OK buttonState = OK.A;
					if( ( flags & 0x0200 ) != 0 ) {
						buttonState = OK.C;
					} else if( ( flags & 0x1000 ) != 0 ) {
						buttonState = OK.B;
					} else if( ( flags & 0x0100 ) != 0 ) {
						buttonState = OK.D;
					}
					( ( IE )this ).WB( graphics, bounds, buttonState );
				} else if( ( kind & 0x0004 ) != 0 ) {
					// Kinds with bit 0x04 go to JE.DD, with the same priority and +4 rule as kind
					// 0.
					GL radioState = GL.A;
					if( ( flags & 0x1000 ) != 0 ) {
						radioState = GL.B;
					} else if( ( flags & 0x0200 ) != 0 ) {
						radioState = GL.C;
					} else if( ( flags & 0x0100 ) != 0 ) {
						radioState = GL.D;
					}
					if( ( flags & 0x0400 ) != 0 ) {
						radioState = ( GL )( ( int )radioState + 4 );
					}
					( ( JE )this ).DD( graphics, bounds,
						ContentAlignment.MiddleCenter, radioState );
				} else {
					// Other kinds draw nothing and report false, though the background fill above
					// may already have run.
					handled = false;
				}
			} else if( type == 3 ) {
				// Type 3 uses the state priority 0x1000, 0x0200, 0x0100, else DL.A; the DL state
				// is passed on, cast to TK for kind 5.
				DL scrollState = DL.A;
				if( ( flags & 0x1000 ) != 0 ) {
					scrollState = DL.B;
				} else if( ( flags & 0x0200 ) != 0 ) {
					scrollState = DL.C;
				} else if( ( flags & 0x0100 ) != 0 ) {
					scrollState = DL.D;
				}
				// Kind 5 fills with HC.DD and calls RE.GD; kinds 0 and 1 call F.DC with ZJ.A and
				// ZJ.B; 2 and 3 call F.EC the same way; 8 calls F.FC with GK.A. Any other kind
				// draws nothing but still returns true.
				switch( kind ) {
				case 5:
					graphics.NB( bounds, this.skin.HC.DD );
					( ( RE )this ).GD( graphics, bounds, ( TK )scrollState );
					break;
				case 0:
					( ( F )this ).DC( graphics, bounds,
						ZJ.A, scrollState );
					break;
				case 1:
					( ( F )this ).DC( graphics, bounds,
						ZJ.B, scrollState );
					break;
				case 2:
					( ( F )this ).EC( graphics, bounds,
						ZJ.A, scrollState );
					break;
				case 3:
					( ( F )this ).EC( graphics, bounds,
						ZJ.B, scrollState );
					break;
				case 8:
					( ( F )this ).FC( graphics, bounds, GK.A );
					break;
				default:
					break;
				}
			} else {
				handled = false;
			}
			// Z(hdc) runs for every type, pairing the Y(hdc) above.
			graphics.Z( hdc );
			return handled;
		}
		/// <summary>
		/// Returns 0 when the request is drawn and 1 when it is refused. The rect becomes a DJ and
		/// is checked against MaxPartSize, the part and state ids become zero-based, and the part
		/// class handle picks a branch. Each branch binds the shared context with Y(hdc) and
		/// releases it with Z(hdc), even when it sets result 1.
		/// </summary>
		int AB.RC( IntPtr partClass, nint hdc, int partId, int stateId,
			ref CD.WB rect, nint clip ) {
			DJ bounds = new( rect.eq, rect.er, rect.es, rect.et );
			// TB and UB must both lie in 1..3072; a rect whose TB is 4000 returns 1 at once.
			if( bounds.TB <= 0 || bounds.TB > MaxPartSize ) {
				return 1;
			}
			if( bounds.UB <= 0 || bounds.UB > MaxPartSize ) {
				return 1;
			}
			int part = partId - 1;
			int state = stateId - 1;
			int result = 0;
			if( partClass == AO.I.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				if( part == 0 ) {
					// States are capped per part: 4 for part 0, 11 for part 2 and 7 for part 1. So
					// stateId 20 for part 1 gives state 19, capped to 7.
					if( state > 4 ) {
						state = 4;
					}
					( ( IE )this ).WB( graphics, bounds, ( OK )state );
				} else if( part == 2 ) {
					if( state > 11 ) {
						state = 11;
					}
					( ( I )this ).MC( graphics, bounds,
						ContentAlignment.MiddleCenter, ( PK )state );
				} else if( part == 1 ) {
					if( state > 7 ) {
						state = 7;
					}
					( ( JE )this ).DD( graphics, bounds,
						ContentAlignment.MiddleCenter, ( GL )state );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.J.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				// Parts 3 and 4 both go to RE.FD, and parts 0 and 5 go to RE.GD, each with the
				// state cast to TK.
				if( part == 3 ) {
					( ( RE )this ).FD( graphics, bounds, ( TK )state );
				} else if( part == 0 || part == 5 ) {
					( ( RE )this ).GD( graphics, bounds, ( TK )state );
				} else if( part == 4 ) {
					( ( RE )this ).FD( graphics, bounds, ( TK )state );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.S.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				// Part 9 only fills bounds through F.FC; other parts go through MapScrollBarPart.
				if( part == 9 ) {
					( ( F )this ).FC( graphics, bounds );
				} else {
					// For every part except 0, state 4 is rewritten to 1 before mapping; part 0
					// keeps 4, which its table maps to ZJ.B with DL.A.
					if( part != 0 && state == 4 ) {
						state = 1;
					}
					// SG.B results go to F.DC and SG.A results to F.EC; an unmapped pair returns
					// 1.
					if( this.MapScrollBarPart( part, state, out SG orientation, out ZJ scrollPart,
						out DL scrollState ) ) {
						if( orientation == SG.B ) {
							( ( F )this ).DC( graphics, bounds, scrollPart, scrollState );
						} else {
							( ( F )this ).EC( graphics, bounds, scrollPart, scrollState );
						}
					} else {
						result = 1;
					}
				}
				graphics.Z( hdc );
			} else if( partClass == AO.W.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				if( part == 0 ) {
					( ( QE )this ).VB( graphics, bounds, BL.A );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.X.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				// Only part -1 (partId 0) is handled, by filling bounds with the CH.EB brush.
				if( part == -1 ) {
					graphics.NB( bounds, this.skin.HC.XC( CH.EB ) );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.L.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				if( part == 0 ) {
					( ( AF )this ).UE( graphics, bounds, EK.A, ( KL )state );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.T.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				if( part == 0 ) {
					( ( E )this ).WB( graphics, bounds, JK.A, ( UL )state );
				} else if( part == 1 ) {
					( ( E )this ).WB( graphics, bounds, JK.B, ( UL )state );
				} else if( part == 2 ) {
					( ( E )this ).WB( graphics, bounds, JK.C, ( UL )state );
				} else if( part == 3 ) {
					( ( E )this ).WB( graphics, bounds, JK.D, ( UL )state );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.V.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				// Part 9 goes to G.IC and part 8 to XE.QE. Parts 0 to 7 pair up as 0/4, 1/5, 2/6
				// and 3/7 onto HK.E, HK.F, HK.G and HK.H. All of them use TabAlignment.Top, so no
				// flipped parts are made here.
				if( part == 9 ) {
					( ( G )this ).IC( graphics, bounds, bounds, PL.A,
						TabAlignment.Top );
				} else if( part == 8 ) {
					( ( XE )this ).QE( graphics, bounds, QL.A,
						TabAlignment.Top );
				} else if( part == 0 || part == 4 ) {
					( ( XE )this ).PE( graphics, bounds,
						HK.E, ( OL )state, TabAlignment.Top );
				} else if( part == 1 || part == 5 ) {
					( ( XE )this ).PE( graphics, bounds,
						HK.F, ( OL )state, TabAlignment.Top );
				} else if( part == 2 || part == 6 ) {
					( ( XE )this ).PE( graphics, bounds,
						HK.G, ( OL )state, TabAlignment.Top );
				} else if( part == 3 || part == 7 ) {
					( ( XE )this ).PE( graphics, bounds,
						HK.H, ( OL )state, TabAlignment.Top );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.Z.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				if( part == 1 ) {
					( ( PE )this ).ED( graphics, bounds, ( JL )state );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.U.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				// Part -1 draws the whole skin.XB.E element, part 2 the F[2] element through YC,
				// and parts 0 and 1 the AK.A and AK.B parts with HL.A.
				if( part == -1 ) {
					( ( EB )this ).KC( graphics, bounds, HL.A );
				} else if( part == 2 ) {
					( ( EB )this ).YC( graphics, bounds, ( BK )state );
				} else if( part == 0 ) {
					( ( EB )this ).XC( graphics, bounds, AK.A, HL.A );
				} else if( part == 1 ) {
					( ( EB )this ).XC( graphics, bounds, AK.B, HL.A );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else if( partClass == AO.AB.F ) {
				QJ graphics = this.IB();
				graphics.Y( hdc );
				// Parts 1 and 5 both draw FK.B at WK.A; part 25 goes to F.FC with GK.A.
				if( part == 1 || part == 5 ) {
					( ( WE )this ).QD( graphics, bounds,
						FK.B, WK.A );
				} else if( part == 25 ) {
					( ( F )this ).FC( graphics, bounds, GK.A );
				} else {
					result = 1;
				}
				graphics.Z( hdc );
			} else {
				// Unknown part classes draw nothing and return 1 without touching the context.
				result = 1;
			}
			return result;
		}
		/// <summary>
		/// Turns a zero-based part and state into an orientation, a ZJ part and a DL state, and
		/// reports whether the pair was recognised. Every out parameter is assigned on every path;
		/// input it does not recognise gets SG.B, ZJ.C and DL.A, with false.
		/// </summary>
		private bool MapScrollBarPart( int part, int state, out SG orientation, out ZJ scrollPart,
			out DL scrollState ) {
			bool mapped = true;
			switch( part ) {
			// Part 0 carries everything in the state: 0-3 are SG.B ZJ.A, 4-7 SG.B ZJ.B, 8-11 SG.A
			// ZJ.A and 12-15 SG.A ZJ.B, with the position in each group giving DL.A to DL.D.
			// States 16 to 19 repeat the four groups with DL.B. State 6, for example, gives SG.B,
			// ZJ.B, DL.C.
			case 0:
				switch( state ) {
				case 0:
					orientation = SG.B;
					scrollPart = ZJ.A;
					scrollState = DL.A;
					break;
				case 1:
					orientation = SG.B;
					scrollPart = ZJ.A;
					scrollState = DL.B;
					break;
				case 2:
					orientation = SG.B;
					scrollPart = ZJ.A;
					scrollState = DL.C;
					break;
				case 3:
					orientation = SG.B;
					scrollPart = ZJ.A;
					scrollState = DL.D;
					break;
				case 16:
					orientation = SG.B;
					scrollPart = ZJ.A;
					scrollState = DL.B;
					break;
				case 4:
					orientation = SG.B;
					scrollPart = ZJ.B;
					scrollState = DL.A;
					break;
				case 5:
					orientation = SG.B;
					scrollPart = ZJ.B;
					scrollState = DL.B;
					break;
				case 6:
					orientation = SG.B;
					scrollPart = ZJ.B;
					scrollState = DL.C;
					break;
				case 7:
					orientation = SG.B;
					scrollPart = ZJ.B;
					scrollState = DL.D;
					break;
				case 17:
					orientation = SG.B;
					scrollPart = ZJ.B;
					scrollState = DL.B;
					break;
				case 8:
					orientation = SG.A;
					scrollPart = ZJ.A;
					scrollState = DL.A;
					break;
				case 9:
					orientation = SG.A;
					scrollPart = ZJ.A;
					scrollState = DL.B;
					break;
				case 10:
					orientation = SG.A;
					scrollPart = ZJ.A;
					scrollState = DL.C;
					break;
				case 11:
					orientation = SG.A;
					scrollPart = ZJ.A;
					scrollState = DL.D;
					break;
				case 18:
					orientation = SG.A;
					scrollPart = ZJ.A;
					scrollState = DL.B;
					break;
				case 12:
					orientation = SG.A;
					scrollPart = ZJ.B;
					scrollState = DL.A;
					break;
				case 13:
					orientation = SG.A;
					scrollPart = ZJ.B;
					scrollState = DL.B;
					break;
				case 14:
					orientation = SG.A;
					scrollPart = ZJ.B;
					scrollState = DL.C;
					break;
				case 15:
					orientation = SG.A;
					scrollPart = ZJ.B;
					scrollState = DL.D;
					break;
				case 19:
					orientation = SG.A;
					scrollPart = ZJ.B;
					scrollState = DL.B;
					break;
				default:
					orientation = SG.B;
					scrollPart = ZJ.C;
					scrollState = DL.A;
					mapped = false;
					break;
				}
				break;
			// Other parts pass their state straight through as DL: 2, 8, 5 and 6 are SG.B with
			// ZJ.C, D, E and F, and 1, 7, 3 and 4 are SG.A with the same four parts.
			case 2:
				orientation = SG.B;
				scrollPart = ZJ.C;
				scrollState = ( DL )state;
				break;
			case 8:
				orientation = SG.B;
				scrollPart = ZJ.D;
				scrollState = ( DL )state;
				break;
			case 5:
				orientation = SG.B;
				scrollPart = ZJ.E;
				scrollState = ( DL )state;
				break;
			case 6:
				orientation = SG.B;
				scrollPart = ZJ.F;
				scrollState = ( DL )state;
				break;
			case 1:
				orientation = SG.A;
				scrollPart = ZJ.C;
				scrollState = ( DL )state;
				break;
			case 7:
				orientation = SG.A;
				scrollPart = ZJ.D;
				scrollState = ( DL )state;
				break;
			case 3:
				orientation = SG.A;
				scrollPart = ZJ.E;
				scrollState = ( DL )state;
				break;
			case 4:
				orientation = SG.A;
				scrollPart = ZJ.F;
				scrollState = ( DL )state;
				break;
			default:
				orientation = SG.B;
				scrollPart = ZJ.C;
				scrollState = DL.A;
				mapped = false;
				break;
			}
			return mapped;
		}

		/// <summary>
		/// Sets the shared context's CC to size before calling AB() on it. Both overloads return
		/// the same graphicsContext instance, not a new one.
		/// </summary>
		public QJ IB( Size size ) {
			this.graphicsContext.CC = size;
			this.graphicsContext.AB();
			return this.graphicsContext;
		}

		public QJ IB() {
			this.graphicsContext.AB( );
			return this.graphicsContext;
		}
		/// <summary>
		/// The KnownColor and CH overloads of JB and KB go to HC.WC and HC.XC unchanged.
		/// </summary>
		TI D.JB( KnownColor color ) => this.skin.HC.WC( color );

		GJ D.KB( KnownColor color ) => this.skin.HC.XC( color );

		TI D.JB( CH color ) => this.skin.HC.WC( color );

		GJ D.KB( CH color ) => this.skin.HC.XC( color );

		GJ D.LB => this.skin.HC.CD;

		GJ D.MB => this.skin.HC.DD;

		/// <summary>
		/// These getters expose the flag fields that the public setters below write.
		/// </summary>
		bool D.NB => this.textEffects;

		bool D.PB => this.skinGlyphs;

		bool D.OB => this.skinMenus;

		bool D.QB => this.skinScrollBars;

		bool D.RB => this.flatStyle;

		bool D.TB => this.skinTitleBar;

		bool D.SB => this.skinToolTips;

		bool D.UB => this.disposed;
		/// <summary>
		/// Picks a text colour for an element. Disabled uses element.AI, falling back to HC.SE. A
		/// colour with X set, or ControlText, uses element.ZH, then skin.LB.E.ZH, then HC.TE. A
		/// colour with FB set maps its GB through HC.WC, and anything else is returned as given.
		/// </summary>
		private TI GetTextColor( CO element, TI color, bool disabled ) {
			if( disabled ) {
				if( element.AI.X ) {
					return this.skin.HC.SE;
				} else {
					return element.AI;
				}
			} else if( color.X || color.GB == KnownColor.ControlText ) {
				if( element.ZH.X ) {
					TI buttonColor = this.skin.LB.E.ZH;
					if( buttonColor.X ) {
						return this.skin.HC.TE;
					}
					return buttonColor;
				} else {
					return element.ZH;
				}
			} else if( color.FB ) {
				return this.skin.HC.WC( color.GB );
			}
			return color;
		}
		/// <summary>
		/// The element's ZH, or HC.JE when X is set; if TI.T holds for that colour and HC.GE, HC.JE
		/// is returned instead.
		/// </summary>
		private TI GetForeColor( CO element ) {
			TI foreColor;
			if( element.ZH.X ) {
				foreColor = this.skin.HC.JE;
			} else {
				foreColor = element.ZH;
			}
			if( TI.T( foreColor, this.skin.HC.GE ) ) {
				foreColor = this.skin.HC.JE;
			}
			return foreColor;
		}
		/// <summary>
		/// Disabled uses element.CI, otherwise element.BI; when X is set on the one chosen, HC.QE
		/// or HC.GE is returned instead.
		/// </summary>
		private TI GetBackColor( CO element, bool disabled ) {
			if( disabled ) {
				if( element.CI.X ) {
					return this.skin.HC.QE;
				} else {
					return element.CI;
				}
			} else if( element.BI.X ) {
				return this.skin.HC.GE;
			}
			return element.BI;
		}
		/// <summary>
		/// Disabled uses element.YE(), otherwise element.XE(); a null result falls back to HC.CD or
		/// HC.DD respectively.
		/// </summary>
		private GJ GetBackBrush( CO element, bool disabled ) {
			if( disabled ) {
				return element.YE( ) ?? (this.skin.HC.CD);
			}
			return element.XE( ) ?? (this.skin.HC.DD);
		}
		private TI GetForeColor( CO element, TI color ) {
			if( color.X || color.GB == KnownColor.WindowText ) {
				TI foreColor;
				if( element.ZH.X ) {
					foreColor = this.skin.HC.JE;
				} else {
					foreColor = element.ZH;
				}
				if( TI.T( foreColor, this.skin.HC.GE ) ) {
					foreColor = this.skin.HC.JE;
				}
				return foreColor;
			} else if( color.FB ) {
				return this.skin.HC.WC( color.GB );
			}
			return color;
		}
		private TI GetBackColor( CO element, TI color, bool disabled ) {
			if( disabled ) {
				if( element.CI.X ) {
					return this.skin.HC.QE;
				} else {
					return element.CI;
				}
			} else if( color.X || color.GB == KnownColor.Window ) {
				if( element.BI.X ) {
					return this.skin.HC.GE;
				} else {
					return element.BI;
				}
			} else if( color.FB ) {
				return this.skin.HC.WC( color.GB );
			}
			return color;
		}
		/// <summary>
		/// Builds a region from bounds, combines it with a region made from excluded by calling
		/// CD.K with mode 4 and the first region as target, then frees the second with CD.V. The
		/// caller owns the returned region and has to free it, as H.JC does with CD.V.
		/// </summary>
		private nint CreateExcludedRegion( DJ bounds, DJ excluded ) {
			nint region = CD.L( bounds.IB, bounds.KB, bounds.LB, bounds.MB );
			nint excludedRegion = CD.L( excluded.IB, excluded.KB, excluded.LB, excluded.MB );
			// The first region is both target and first source, so the combined result lands in
			// the handle that gets returned.
			CD.K( region, region, excludedRegion, 4 );
			CD.V( excludedRegion );
			return region;
		}

		/// <summary>
		/// Replaces the shared context that IB hands out; the skin itself can only be read, through
		/// QP.
		/// </summary>
		public QJ PP {
			get => this.graphicsContext;
			set {
				this.graphicsContext = value;
			}
		}

		public FG QP => this.skin;

		/// <summary>
		/// Only stored and returned; DF.FF returns the same value.
		/// </summary>
		public ToolStripRenderer FF {
			get => this.toolStripRenderer;
			set {
				this.toolStripRenderer = value;
			}
		}

		/// <summary>
		/// Write-only: true makes a null font fall back to FJ.L instead of the element's RG.
		/// </summary>
		public bool RP {
			set => this.useDefaultFont = value;
		}

		/// <summary>
		/// Write-only; DF.PD reads the value back.
		/// </summary>
		public bool PD {
			set => this.customToolStrips = value;
		}

		/// <summary>
		/// The setters from here down are write-only and change the flags read by the drawing
		/// members and by the D and WE getters. A change takes effect on the next call; nothing is
		/// redrawn here.
		/// </summary>
		public bool NB {
			set => this.textEffects = value;
		}

		public bool OB {
			set => this.skinMenus = value;
		}

		public bool PB {
			set => this.skinGlyphs = value;
		}

		public bool QB {
			set => this.skinScrollBars = value;
		}

		public bool RB {
			set => this.flatStyle = value;
		}

		public bool AE {
			set => this.menuAnimation = value;
		}

		public bool ZD {
			set => this.menuShadow = value;
		}

		public bool SP {
			set => this.secondaryText = value;
		}

		public bool OE {
			set => this.formCaption = value;
		}

		public bool NE {
			set => this.formBorders = value;
		}

		public bool TB {
			set => this.skinTitleBar = value;
		}

		public bool SB {
			set => this.skinToolTips = value;
		}
	}
}
