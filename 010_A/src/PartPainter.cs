/*
 * Paints skin parts described by a CO through calls on the QJ passed as graphics, choosing between
 * image rendering and border-fill rendering by part.YI. It also answers layout questions: which
 * image a part uses, how large one slice is, and where a glyph lands. Most values follow the same
 * cascade: the part's own value, then the same member on part.ZE, then a caller default where one
 * is taken, then a fixed constant. Every method besides the empty constructor is static and no
 * fields exist, so calls need no set order. GetImage and GetGlyphBounds repeat the selection logic
 * of the drawing methods and must stay in step with them.
 */
using System;
using TelsaNex.Drawing;
using TelsaNex.VisualStyles;
namespace A
{
    using System.Drawing;
    /// <summary>
    /// Each ImageFile branch slices its image the same way. With part.IJ Horizontal the slice is
    /// image.CB / part.PF across; otherwise it is image.DB / part.PF down. Integer division drops
    /// any remainder, so CB 100 with PF 3 gives slices of 33 and the last unit of CB is never
    /// covered.
    /// </summary>
    internal sealed class PartPainter
    {
        /// <summary>
        /// Nothing here needs an instance; callers use the static methods directly.
        /// </summary>
        public PartPainter()
        {
        }

        /// <summary>
        /// ImageFile parts with a nonzero part.PF draw one slice of their image, and BorderFill
        /// parts draw a fill plus an optional border. Every other case draws nothing. That includes
        /// ImageFile with part.PF of 0, because the else branch only handles BorderFill.
        /// </summary>
        public static void DrawBackground(QJ graphics, CO part, DJ bounds, int frame)
        {
            // The PF check guards the divisions by part.PF below.
            if (part.YI == BkgrdType.ImageFile && part.PF != 0)
            {
                // A frame index at or past the slice count wraps to the first slice, so PF 4 with
                // frame 4 draws slice 0. Only this single reset is applied, so frame 9 also
                // becomes 0, not 1.
                if (frame >= part.PF)
                {
                    frame = 0;
                }
                // SG is preferred and TG is the only fallback; the other image members are ignored
                // by background drawing.
                RJ image = part.SG;
                if (image == null)
                {
                    image = part.TG;
                }
                // With no image at all, the bounds are still filled with TI.P before returning.
                if (image == null)
                {
                    graphics.NB(bounds, TI.P);
                    return;
                }
                DJ source;
                if (part.IJ == ImageLayout.Horizontal)
                {
                    // Example: CB 120 with PF 4 gives frameWidth 30, so frame 2 takes the strip
                    // starting at 30 * 2 = 60, with the full DB as its other side.
                    int frameWidth = image.CB / part.PF;
                    source = new DJ(new EJ(frameWidth * frame, 0), frameWidth, image.DB);
                }
                else
                {
                    // Any layout other than Horizontal is sliced this way: DB 90 with PF 3 gives
                    // 30, and frame 1 starts at 30.
                    int frameHeight = image.DB / part.PF;
                    source = new DJ(new EJ(0, frameHeight * frame), image.CB, frameHeight);
                }
                // A local copy of the sizing mode lets TrueSize be switched to Stretch for this
                // call only, leaving part.BJ unchanged.
                SizingType sizing = part.BJ;
                if (sizing == SizingType.TrueSize)
                {
                    // A TrueSize slice whose TB or UB exceeds that of bounds is stretched instead,
                    // but only when part.TH is not empty. A slice TB of 40 in bounds TB 32 with an
                    // empty TH is still drawn at true size.
                    if (source.TB > bounds.TB || source.UB > bounds.UB)
                    {
                        if (!part.TH.IsEmpty())
                        {
                            sizing = SizingType.Stretch;
                        }
                    }
                }
                // In each sizing branch the overloads are tried in a fixed order. image.AB wins
                // first and passes a constant 255; next, part.JI.X selects the overload without
                // JI; only otherwise is part.JI passed. Every branch returns, so exactly one call
                // is made.
                if (sizing == SizingType.Stretch)
                {
                    if (image.AB)
                    {
                        graphics.ZB(image, bounds, source, part.TH, 255, part.EF);
                        return;
                    }
                    if (part.JI.X)
                    {
                        graphics.ZB(image, bounds, source, part.TH, part.EF);
                        return;
                    }
                    graphics.ZB(image, bounds, source, part.TH, part.JI, part.EF);
                    return;
                }
                // Tile uses the same precedence as Stretch, passing part.TH and part.EF to AC
                // instead of ZB.
                if (sizing == SizingType.Tile)
                {
                    if (image.AB)
                    {
                        graphics.AC(image, bounds, source, part.TH, 255, part.EF);
                        return;
                    }
                    if (part.JI.X)
                    {
                        graphics.AC(image, bounds, source, part.TH, part.EF);
                        return;
                    }
                    graphics.AC(image, bounds, source, part.TH, part.JI, part.EF);
                    return;
                }
                // TrueSize ignores part.TH and part.EF and always passes MiddleCenter. A BJ value
                // matching none of the three branches draws nothing.
                if (sizing == SizingType.TrueSize)
                {
                    if (image.AB)
                    {
                        graphics.YB(image, bounds, source, ContentAlignment.MiddleCenter, 255);
                        return;
                    }
                    if (part.JI.X)
                    {
                        graphics.YB(image, bounds, source, ContentAlignment.MiddleCenter);
                        return;
                    }
                    graphics.YB(image, bounds, source, ContentAlignment.MiddleCenter, part.JI);
                    return;
                }
            }
            else if (part.YI == BkgrdType.BorderFill)
            {
                // The fill color cascade is: part.DI on frame 1 when its X is false, otherwise
                // part.YH, then part.ZE.YH, then TI.P. Any frame other than 1 ignores DI.
                TI fillColor = part.YH;
                if (frame == 1)
                {
                    if (!part.DI.X)
                    {
                        fillColor = part.DI;
                    }
                }
                if (fillColor.X)
                {
                    fillColor = part.ZE.YH;
                    if (fillColor.X)
                    {
                        fillColor = TI.P;
                    }
                }
                // When part.CF is false the fill is always drawn. When CF is true it is drawn only
                // if TI.U(part.JI, fillColor) holds. The border below is drawn either way.
                if (!part.CF || TI.U(part.JI, fillColor))
                {
                    graphics.NB(bounds, fillColor);
                }
                // The border color falls back from part.XH to part.ZE.XH to EH.J, tested with X at
                // each step.
                TI borderColor = part.XH;
                if (borderColor.X)
                {
                    borderColor = part.ZE.XH;
                    if (borderColor.X)
                    {
                        borderColor = EH.J;
                    }
                }
                // A border size of 0 takes part.ZE.RF, and that fallback is applied once. A result
                // of 1 uses the two-argument JB and anything above 1 passes the size. A result of
                // 0 or below draws no border.
                int borderSize = part.RF;
                if (borderSize == 0)
                {
                    borderSize = part.ZE.RF;
                }
                if (borderSize == 1)
                {
                    graphics.JB(bounds, borderColor);
                    return;
                }
                if (borderSize > 1)
                {
                    graphics.JB(bounds, borderSize, borderColor);
                }
            }
        }

        /// <summary>
        /// In this alignment variant the image branch only acts for TrueSize, passing the caller's
        /// alignment to YB. Stretch and Tile parts therefore draw nothing here, and no
        /// TrueSize-to-Stretch switch is made.
        /// </summary>
        public static void DrawBackground(QJ graphics, CO part, DJ bounds, ContentAlignment alignment, int frame)
        {
            if (part.YI == BkgrdType.ImageFile && part.PF != 0)
            {
                // Frame wraps to 0 as in the four-argument overload.
                if (frame >= part.PF)
                {
                    frame = 0;
                }
                RJ image = part.SG;
                if (image == null)
                {
                    image = part.TG;
                }
                // When both SG and TG are null, TI.P is still painted over bounds before
                // returning.
                if (image == null)
                {
                    graphics.NB(bounds, TI.P);
                    return;
                }
                DJ source;
                if (part.IJ == ImageLayout.Horizontal)
                {
                    int frameWidth = image.CB / part.PF;
                    source = new DJ(new EJ(frameWidth * frame, 0), frameWidth, image.DB);
                }
                else
                {
                    int frameHeight = image.DB / part.PF;
                    source = new DJ(new EJ(0, frameHeight * frame), image.CB, frameHeight);
                }
                // image.AB, then part.JI.X, decide the overload exactly as in the other
                // DrawBackground.
                if (part.BJ == SizingType.TrueSize)
                {
                    if (image.AB)
                    {
                        graphics.YB(image, bounds, source, alignment, 255);
                        return;
                    }
                    if (part.JI.X)
                    {
                        graphics.YB(image, bounds, source, alignment);
                        return;
                    }
                    graphics.YB(image, bounds, source, alignment, part.JI);
                    return;
                }
            }
            else if (part.YI == BkgrdType.BorderFill)
            {
                TI fillColor = part.YH;
                if (frame == 1)
                {
                    if (!part.DI.X)
                    {
                        fillColor = part.DI;
                    }
                }
                if (fillColor.X)
                {
                    fillColor = part.ZE.YH;
                    if (fillColor.X)
                    {
                        fillColor = TI.P;
                    }
                }
                // The fill is drawn for every BorderFill part here, without the part.CF test of
                // the four-argument overload.
                graphics.NB(bounds, fillColor);
                TI borderColor = part.XH;
                if (borderColor.X)
                {
                    borderColor = part.ZE.XH;
                    if (borderColor.X)
                    {
                        borderColor = EH.J;
                    }
                }
                // Border size rules match the four-argument overload: 0 takes part.ZE.RF, 1 and
                // above draw, and anything else draws no border.
                int borderSize = part.RF;
                if (borderSize == 0)
                {
                    borderSize = part.ZE.RF;
                }
                if (borderSize == 1)
                {
                    graphics.JB(bounds, borderColor);
                    return;
                }
                if (borderSize > 1)
                {
                    graphics.JB(bounds, borderSize, borderColor);
                }
            }
        }

        /// <summary>
        /// The fill color comes from the caller instead of the part's YH/DI cascade, while border
        /// color and size follow the same fallbacks as DrawBackground. A part of any other
        /// background type gets only a TI.P fill over bounds and no border.
        /// </summary>
        public static void DrawBorderFill(QJ graphics, CO part, DJ bounds, TI fillColor, int frame)
        {
            if (part.YI == BkgrdType.BorderFill)
            {
                graphics.NB(bounds, fillColor);
                TI borderColor = part.XH;
                if (borderColor.X)
                {
                    borderColor = part.ZE.XH;
                    if (borderColor.X)
                    {
                        borderColor = EH.J;
                    }
                }
                // After the size fallback, a value of 0 or less leaves the fill without a border.
                int borderSize = part.RF;
                if (borderSize == 0)
                {
                    borderSize = part.ZE.RF;
                }
                if (borderSize == 1)
                {
                    graphics.JB(bounds, borderColor);
                    return;
                }
                if (borderSize > 1)
                {
                    graphics.JB(bounds, borderSize, borderColor);
                    return;
                }
            }
            else
            {
                graphics.NB(bounds, TI.P);
            }
        }

        /// <summary>
        /// The glyph image comes from part.ZG or, when that is null and part.KJ is Size, from a
        /// size-based walk over TG to XG. If ZG is null and KJ is anything else, nothing is drawn.
        /// GetGlyphBounds repeats this selection and sizing to return the rectangle, so changes
        /// here need matching changes there.
        /// </summary>
        public static void DrawGlyph(QJ graphics, CO part, DJ bounds, int frame)
        {
            // content is bounds after Q with part.UH; the rest of the method measures and draws
            // against content, not bounds.
            DJ content = bounds;
            content.Q(part.UH);
            // The measure is the larger of TB and UB unless they differ by more than 6, in which
            // case it is the smaller: TB 20 with UB 16 gives 20, but TB 30 with UB 16 gives 16.
            int size = Math.Max(content.TB, content.UB);
            if (Math.Abs(content.TB - content.UB) > 6)
            {
                size = Math.Min(content.TB, content.UB);
            }
            RJ image = part.ZG;
            // Each candidate's measure is Math.Max(CB, DB) / part.PF. From TG the walk moves on to
            // UG, then VG, while size exceeds the current measure and the next image exists. From
            // VG on it keeps moving while size is larger, but settles one step back when the next
            // image is large enough. Example with measures TG 16, UG 24, VG 32, WG 48, XG 64: size
            // 20 keeps UG, size 30 reaches VG and returns to UG, size 40 ends on VG, size 70 keeps
            // XG.
            if (image == null && part.KJ == ImageSelectType.Size && part.TG != null)
            {
                image = part.TG;
                if (size > Math.Max(image.CB, image.DB) / part.PF && part.UG != null)
                {
                    image = part.UG;
                    if (size > Math.Max(image.CB, image.DB) / part.PF && part.VG != null)
                    {
                        image = part.VG;
                        // When WG is null the walk stops on VG even though size is larger than its
                        // measure.
                        if (size > Math.Max(image.CB, image.DB) / part.PF)
                        {
                            if (part.WG != null)
                            {
                                image = part.WG;
                                if (size > Math.Max(image.CB, image.DB) / part.PF)
                                {
                                    // A null XG leaves WG in place; otherwise XG is kept only when
                                    // size still exceeds its measure, and a large enough XG gives
                                    // WG back.
                                    if (part.XG != null)
                                    {
                                        image = part.XG;
                                        if (size <= Math.Max(image.CB, image.DB) / part.PF)
                                        {
                                            image = part.WG;
                                        }
                                    }
                                }
                                else
                                {
                                    image = part.VG;
                                }
                            }
                        }
                        else
                        {
                            image = part.UG;
                        }
                    }
                }
            }
            // The frame wrap runs after image selection, and the slice arithmetic below uses the
            // selected image.
            if (frame >= part.PF)
            {
                frame = 0;
            }
            if (image != null)
            {
                DJ source;
                if (part.IJ == ImageLayout.Horizontal)
                {
                    int frameWidth = image.CB / part.PF;
                    source = new DJ(new EJ(frameWidth * frame, 0), frameWidth, image.DB);
                }
                else
                {
                    int frameHeight = image.DB / part.PF;
                    source = new DJ(new EJ(0, frameHeight * frame), image.CB, frameHeight);
                }
                // With part.OF set, a slice larger than content by more than 2 in TB or UB goes
                // through ZB into target instead. Content TB 16 accepts a slice TB of 18 but not
                // 19. target is built from the smaller of content.TB and content.UB and placed in
                // content with GB and MiddleCenter.
                if (part.OF)
                {
                    if (source.TB > content.TB + 2 || source.UB > content.UB + 2)
                    {
                        DJ target = new DJ(Math.Min(content.TB, content.UB));
                        target.GB(content, ContentAlignment.MiddleCenter);
                        // Same overload precedence as the backgrounds, but the value consulted is
                        // part.UI rather than part.JI.
                        if (image.AB)
                        {
                            graphics.ZB(image, target, source, 255);
                            return;
                        }
                        if (part.UI.X)
                        {
                            graphics.ZB(image, target, source);
                            return;
                        }
                        graphics.ZB(image, target, source, part.UI);
                        return;
                    }
                }
                // Otherwise, including whenever part.OF is false, the slice goes to YB against the
                // whole content with MiddleCenter.
                if (image.AB)
                {
                    graphics.YB(image, content, source, ContentAlignment.MiddleCenter, 255);
                    return;
                }
                if (part.UI.X)
                {
                    graphics.YB(image, content, source, ContentAlignment.MiddleCenter);
                    return;
                }
                graphics.YB(image, content, source, ContentAlignment.MiddleCenter, part.UI);
            }
        }

        /// <summary>
        /// For ImageFile parts with image.AB set, bounds are first filled with GJ.D and the image
        /// is then drawn with 255. Otherwise the image is drawn without passing part.JI, unlike
        /// DrawBackground, and there is no TrueSize-to-Stretch switch. Every other part goes to the
        /// four-argument DrawBackground, which draws nothing for ImageFile with part.PF of 0.
        /// </summary>
        public static void DrawClearedBackground(QJ graphics, CO part, DJ bounds, int frame)
        {
            if (part.YI == BkgrdType.ImageFile && part.PF != 0)
            {
                if (frame >= part.PF)
                {
                    frame = 0;
                }
                RJ image = part.SG;
                if (image == null)
                {
                    image = part.TG;
                }
                if (image == null)
                {
                    graphics.NB(bounds, TI.P);
                    return;
                }
                DJ source;
                if (part.IJ == ImageLayout.Horizontal)
                {
                    int frameWidth = image.CB / part.PF;
                    source = new DJ(new EJ(frameWidth * frame, 0), frameWidth, image.DB);
                }
                else
                {
                    int frameHeight = image.DB / part.PF;
                    source = new DJ(new EJ(0, frameHeight * frame), image.CB, frameHeight);
                }
                if (part.BJ == SizingType.Stretch)
                {
                    if (image.AB)
                    {
                        // The GJ.D fill must precede the image call so the image is drawn over it;
                        // reversing the two would cover the image.
                        graphics.NB(bounds, GJ.D);
                        graphics.ZB(image, bounds, source, part.TH, 255, part.EF);
                        return;
                    }
                    graphics.ZB(image, bounds, source, part.TH, part.EF);
                    return;
                }
                if (part.BJ == SizingType.Tile)
                {
                    if (image.AB)
                    {
                        graphics.NB(bounds, GJ.D);
                        graphics.AC(image, bounds, source, part.TH, 255, part.EF);
                        return;
                    }
                    graphics.AC(image, bounds, source, part.TH, part.EF);
                    return;
                }
                // A BJ matching none of the three modes draws nothing.
                if (part.BJ == SizingType.TrueSize)
                {
                    if (image.AB)
                    {
                        graphics.NB(bounds, GJ.D);
                        graphics.YB(image, bounds, source, ContentAlignment.MiddleCenter, 255);
                        return;
                    }
                    graphics.YB(image, bounds, source, ContentAlignment.MiddleCenter);
                    return;
                }
            }
            else
            {
                DrawBackground(graphics, part, bounds, frame);
            }
        }

        /// <summary>
        /// A null font goes through part.RG, part.ZE.RG and FJ.L. A textColor with X set goes
        /// through part.ZH, part.ZE.ZH, fallbackColor and finally EH.V. text and flags pass to SB
        /// unchanged.
        /// </summary>
        public static void DrawText(QJ graphics, CO part, DJ bounds, FJ font, string text, uint flags, bool drawShadow, TI textColor, TI fallbackColor)
        {
            if (font == null)
            {
                font = part.RG;
                if (font == null)
                {
                    font = part.ZE.RG;
                    if (font == null)
                    {
                        font = FJ.L;
                    }
                }
            }
            if (textColor.X)
            {
                textColor = part.ZH;
                if (textColor.X)
                {
                    textColor = part.ZE.ZH;
                    if (textColor.X)
                    {
                        textColor = fallbackColor;
                        if (textColor.X)
                        {
                            textColor = EH.V;
                        }
                    }
                }
            }
            DJ content = bounds;
            content.Q(part.UH);
            // When drawShadow is true, the part's own HJ is used if it is neither Undefined nor
            // None; otherwise part.ZE.HJ is tried, so at most one shadow is drawn. The shadow goes
            // first so the main text is drawn after it.
            if (drawShadow)
            {
                if (part.HJ != TextShadowType.Undefined && part.HJ != TextShadowType.None)
                {
                    // For the shadow call, offset.N is added to IB and offset.O to KB; both are
                    // subtracted afterwards so the main text draws at the unshifted position. An
                    // offset of (1, 2) moves the shadow 1 along IB and 2 along KB.
                    EJ offset = part.LH;
                    content.IB += offset.N;
                    content.KB += offset.O;
                    graphics.SB(text, content, font, part.SI, flags);
                    content.IB -= offset.N;
                    content.KB -= offset.O;
                }
                else if (part.ZE.HJ != TextShadowType.Undefined && part.ZE.HJ != TextShadowType.None)
                {
                    EJ offset = part.ZE.LH;
                    content.IB += offset.N;
                    content.KB += offset.O;
                    graphics.SB(text, content, font, part.ZE.SI, flags);
                    content.IB -= offset.N;
                    content.KB -= offset.O;
                }
            }
            // The main text is always drawn, whether or not a shadow was.
            graphics.SB(text, content, font, textColor, flags);
        }

        /// <summary>
        /// font and textColor are used exactly as given, with no null or X fallbacks, so a null
        /// font reaches SB unchanged. The shadow logic matches the nine-argument overload.
        /// </summary>
        public static void DrawText(QJ graphics, CO part, DJ bounds, FJ font, string text, uint flags, bool drawShadow, TI textColor)
        {
            DJ content = bounds;
            content.Q(part.UH);
            if (drawShadow)
            {
                if (part.HJ != TextShadowType.Undefined && part.HJ != TextShadowType.None)
                {
                    EJ offset = part.LH;
                    content.IB += offset.N;
                    content.KB += offset.O;
                    graphics.SB(text, content, font, part.SI, flags);
                    content.IB -= offset.N;
                    content.KB -= offset.O;
                }
                else if (part.ZE.HJ != TextShadowType.Undefined && part.ZE.HJ != TextShadowType.None)
                {
                    EJ offset = part.ZE.LH;
                    content.IB += offset.N;
                    content.KB += offset.O;
                    graphics.SB(text, content, font, part.ZE.SI, flags);
                    content.IB -= offset.N;
                    content.KB -= offset.O;
                }
            }
            graphics.SB(text, content, font, textColor, flags);
        }

        /// <summary>
        /// For ImageFile parts, four edge strips of bounds are painted with brush, their extent
        /// taken from the sides of new Margins(2); other background types draw nothing.
        /// </summary>
        public static void DrawFrame(QJ graphics, GJ brush, CO part, DJ bounds)
        {
            if (part.YI == BkgrdType.ImageFile)
            {
                Margins margins = new Margins(2);
                // The top and bottom strips span IB to LB in full. The left and right strips run
                // only between them, from KB + Top to MB - Bottom, so each corner is painted once.
                graphics.NB(new DJ(bounds.IB, bounds.KB, bounds.LB, bounds.KB + margins.Top), brush);
                graphics.NB(new DJ(bounds.IB, bounds.KB + margins.Top, bounds.IB + margins.Left, bounds.MB - margins.Bottom), brush);
                graphics.NB(new DJ(bounds.LB - margins.Right, bounds.KB + margins.Top, bounds.LB, bounds.MB - margins.Bottom), brush);
                graphics.NB(new DJ(bounds.IB, bounds.MB - margins.Bottom, bounds.LB, bounds.MB), brush);
            }
        }

        /// <summary>
        /// Same font cascade as DrawText: part.RG, then part.ZE.RG, then FJ.L.
        /// </summary>
        public static FJ GetFont(CO part)
        {
            FJ font = part.RG;
            if (font == null)
            {
                font = part.ZE.RG;
                if (font == null)
                {
                    font = FJ.L;
                }
            }
            return font;
        }

        /// <summary>
        /// Returns part.AI, falling back to part.ZE.AI, then defaultColor, then EH.U, with X tested
        /// at each step.
        /// </summary>
        public static TI GetAccentColor(CO part, TI defaultColor)
        {
            TI color = part.AI;
            if (color.X)
            {
                color = part.ZE.AI;
                if (color.X)
                {
                    color = defaultColor;
                    if (color.X)
                    {
                        color = EH.U;
                    }
                }
            }
            return color;
        }

        /// <summary>
        /// The text color cascade used by DrawText: part.ZH, part.ZE.ZH, defaultColor, then EH.V.
        /// </summary>
        public static TI GetTextColor(CO part, TI defaultColor)
        {
            TI color = part.ZH;
            if (color.X)
            {
                color = part.ZE.ZH;
                if (color.X)
                {
                    color = defaultColor;
                    if (color.X)
                    {
                        color = EH.V;
                    }
                }
            }
            return color;
        }

        /// <summary>
        /// Reads the same ZH values as GetTextColor and differs only in the last fallback, EH.L
        /// instead of EH.V. The two results match whenever the part, part.ZE or defaultColor
        /// supplies a value.
        /// </summary>
        public static TI GetSecondaryTextColor(CO part, TI defaultColor)
        {
            TI color = part.ZH;
            if (color.X)
            {
                color = part.ZE.ZH;
                if (color.X)
                {
                    color = defaultColor;
                    if (color.X)
                    {
                        color = EH.L;
                    }
                }
            }
            return color;
        }

        /// <summary>
        /// The fill cascade is part.YH, part.ZE.YH, defaultColor, then EH.S; unlike DrawBackground
        /// it never reads part.DI.
        /// </summary>
        public static TI GetFillColor(CO part, TI defaultColor)
        {
            TI color = part.YH;
            if (color.X)
            {
                color = part.ZE.YH;
                if (color.X)
                {
                    color = defaultColor;
                    if (color.X)
                    {
                        color = EH.S;
                    }
                }
            }
            return color;
        }

        /// <summary>
        /// Non-empty text calls the six-argument MB with bounds, content (bounds after Q with
        /// part.UH), font, flags and 0. Empty text calls the one-argument MB on bounds after Q with
        /// an inset taken from part.UH. text must not be null, since its Length is read. The font
        /// fallback skips part.ZE, going straight from part.RG to FJ.L.
        /// </summary>
        public static void DrawTextOrFocus(QJ graphics, CO part, DJ bounds, string text, FJ font, uint flags)
        {
            if (font == null)
            {
                font = part.RG;
                if (font == null)
                {
                    font = FJ.L;
                }
            }
            if (text.Length > 0)
            {
                DJ content = bounds;
                content.Q(part.UH);
                graphics.MB(text, bounds, content, font, flags, 0);
                return;
            }
            // The inset is the largest side of part.UH minus 1, but at least 1. Left 3, Right 5,
            // Top 2, Bottom 2 gives max(5, 2) - 1 = 4, while all sides 0 or 1 give 1.
            int horizontal = (part.UH.Left <= part.UH.Right) ? part.UH.Right : part.UH.Left;
            int vertical = (part.UH.Top <= part.UH.Bottom) ? part.UH.Bottom : part.UH.Top;
            int inset = Math.Max(horizontal, vertical) - 1;
            if (inset <= 0)
            {
                inset = 1;
            }
            bounds.Q(inset);
            graphics.MB(bounds);
        }

        /// <summary>
        /// The text branch passes bounds for both rectangle arguments without applying part.UH, and
        /// forwards glowSize in place of 0. The empty-text branch matches the six-argument
        /// overload.
        /// </summary>
        public static void DrawTextOrFocus(QJ graphics, CO part, DJ bounds, string text, FJ font, uint flags, int glowSize)
        {
            if (font == null)
            {
                font = part.RG;
                if (font == null)
                {
                    font = FJ.L;
                }
            }
            if (text.Length > 0)
            {
                graphics.MB(text, bounds, bounds, font, flags, glowSize);
                return;
            }
            int horizontal = (part.UH.Left <= part.UH.Right) ? part.UH.Right : part.UH.Left;
            int vertical = (part.UH.Top <= part.UH.Bottom) ? part.UH.Bottom : part.UH.Top;
            int inset = Math.Max(horizontal, vertical) - 1;
            if (inset <= 0)
            {
                inset = 1;
            }
            bounds.Q(inset);
            graphics.MB(bounds);
        }

        /// <summary>
        /// For ImageFile parts with a nonzero part.PF, returns the first non-null of SG, TG, UG,
        /// VG, WG and XG. Every other part, or all six being null, gives null; no size check is
        /// made.
        /// </summary>
        public static RJ GetImage(CO part)
        {
            if (part.YI != BkgrdType.ImageFile || part.PF == 0)
            {
                return null;
            }
            if (part.SG != null)
            {
                return part.SG;
            }
            if (part.TG != null)
            {
                return part.TG;
            }
            if (part.UG != null)
            {
                return part.UG;
            }
            if (part.VG != null)
            {
                return part.VG;
            }
            if (part.WG != null)
            {
                return part.WG;
            }
            if (part.XG != null)
            {
                return part.XG;
            }
            return null;
        }

        /// <summary>
        /// Parts not sized TrueSize get the plain priority order of GetImage(CO). TrueSize parts
        /// use the ZG-then-size walk of DrawGlyph, measured against bounds after Q with part.UH.
        /// </summary>
        public static RJ GetImage(CO part, DJ bounds)
        {
            if (part.YI != BkgrdType.ImageFile || part.PF == 0)
            {
                return null;
            }
            if (part.BJ != SizingType.TrueSize)
            {
                if (part.SG != null)
                {
                    return part.SG;
                }
                if (part.TG != null)
                {
                    return part.TG;
                }
                if (part.UG != null)
                {
                    return part.UG;
                }
                if (part.VG != null)
                {
                    return part.VG;
                }
                if (part.WG != null)
                {
                    return part.WG;
                }
                if (part.XG != null)
                {
                    return part.XG;
                }
                return null;
            }
            // size is measured as in DrawGlyph: TB 20 with UB 16 gives 20, while TB 30 with UB 16
            // gives 16.
            DJ content = bounds;
            content.Q(part.UH);
            int size = Math.Max(content.TB, content.UB);
            if (Math.Abs(content.TB - content.UB) > 6)
            {
                size = Math.Min(content.TB, content.UB);
            }
            RJ image = part.ZG;
            if (image == null)
            {
                // Unlike DrawGlyph, a KJ other than Size falls back to TG, so a result is possible
                // without the walk. With KJ Size and a null TG, the result is null.
                if (part.KJ == ImageSelectType.Size)
                {
                    if (part.TG != null)
                    {
                        image = part.TG;
                        // The walk and its step-back rule match DrawGlyph case for case; the guard
                        // at the top keeps part.PF nonzero for these divisions.
                        if (size > Math.Max(image.CB, image.DB) / part.PF && part.UG != null)
                        {
                            image = part.UG;
                            if (size > Math.Max(image.CB, image.DB) / part.PF && part.VG != null)
                            {
                                image = part.VG;
                                if (size > Math.Max(image.CB, image.DB) / part.PF)
                                {
                                    if (part.WG != null)
                                    {
                                        image = part.WG;
                                        if (size > Math.Max(image.CB, image.DB) / part.PF)
                                        {
                                            if (part.XG != null)
                                            {
                                                image = part.XG;
                                                if (size <= Math.Max(image.CB, image.DB) / part.PF)
                                                {
                                                    image = part.WG;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            image = part.VG;
                                        }
                                    }
                                }
                                else
                                {
                                    image = part.UG;
                                }
                            }
                        }
                    }
                }
                else
                {
                    image = part.TG;
                }
            }
            return image;
        }

        /// <summary>
        /// Returns the size of one slice of SG, or of TG when SG is null, built with the
        /// two-argument DJ constructor. DJ.K is returned for non-ImageFile parts, for part.PF of 0,
        /// or when there is no image. A non-Horizontal layout with CB 16, DB 64 and PF 4 gives (16,
        /// 16).
        /// </summary>
        public static DJ GetFrameSize(CO part)
        {
            if (part.YI == BkgrdType.ImageFile && part.PF != 0)
            {
                RJ image = part.SG;
                if (image == null)
                {
                    image = part.TG;
                }
                if (image == null)
                {
                    return DJ.K;
                }
                if (part.IJ == ImageLayout.Horizontal)
                {
                    int frameWidth = image.CB / part.PF;
                    return new DJ(frameWidth, image.DB);
                }
                int frameHeight = image.DB / part.PF;
                return new DJ(image.CB, frameHeight);
            }
            return DJ.K;
        }

        /// <summary>
        /// Returns the rectangle DrawGlyph would draw into, using the same image choice, slice size
        /// and part.OF rule; when no image is chosen it returns content itself.
        /// </summary>
        public static DJ GetGlyphBounds(CO part, DJ bounds)
        {
            DJ content = bounds;
            content.Q(part.UH);
            int size = Math.Max(content.TB, content.UB);
            if (Math.Abs(content.TB - content.UB) > 6)
            {
                size = Math.Min(content.TB, content.UB);
            }
            RJ image = part.ZG;
            if (image == null && part.KJ == ImageSelectType.Size && part.TG != null)
            {
                image = part.TG;
                if (size > Math.Max(image.CB, image.DB) / part.PF && part.UG != null)
                {
                    image = part.UG;
                    if (size > Math.Max(image.CB, image.DB) / part.PF && part.VG != null)
                    {
                        image = part.VG;
                        if (size > Math.Max(image.CB, image.DB) / part.PF)
                        {
                            if (part.WG != null)
                            {
                                image = part.WG;
                                if (size > Math.Max(image.CB, image.DB) / part.PF)
                                {
                                    if (part.XG != null)
                                    {
                                        image = part.XG;
                                        if (size <= Math.Max(image.CB, image.DB) / part.PF)
                                        {
                                            image = part.WG;
                                        }
                                    }
                                }
                                else
                                {
                                    image = part.VG;
                                }
                            }
                        }
                        else
                        {
                            image = part.UG;
                        }
                    }
                }
            }
            if (image != null)
            {
                DJ frameSize;
                if (part.IJ == ImageLayout.Horizontal)
                {
                    int frameWidth = image.CB / part.PF;
                    frameSize = new DJ(frameWidth, image.DB);
                }
                else
                {
                    int frameHeight = image.DB / part.PF;
                    frameSize = new DJ(image.CB, frameHeight);
                }
                // Same more-than-2 tolerance as DrawGlyph: content UB 24 accepts a slice UB of 26
                // but sends 27 to the shrunk rectangle.
                if (part.OF)
                {
                    if (frameSize.TB > content.TB + 2 || frameSize.UB > content.UB + 2)
                    {
                        DJ shrunk = new DJ(Math.Min(content.TB, content.UB));
                        shrunk.GB(content, ContentAlignment.MiddleCenter);
                        return shrunk;
                    }
                }
                // A slice that fits is placed with GB at MiddleCenter of content, keeping its own
                // TB and UB.
                DJ glyph = new DJ(frameSize.TB, frameSize.UB);
                glyph.GB(content, ContentAlignment.MiddleCenter);
                return glyph;
            }
            return content;
        }

        /// <summary>
        /// Only ImageGlyph parts report a size. The image is ZG, then XG down to TG, the reverse of
        /// GetImage's order, and SG is never considered. The slice size is computed like
        /// GetFrameSize, and DJ.K is returned when nothing is found.
        /// </summary>
        public static DJ GetGlyphSize(CO part)
        {
            if (part.JJ == GlyphType.ImageGlyph)
            {
                RJ image = part.ZG;
                if (image == null)
                {
                    image = part.XG;
                    if (image == null)
                    {
                        image = part.WG;
                        if (image == null)
                        {
                            image = part.VG;
                            if (image == null)
                            {
                                image = part.UG;
                                if (image == null)
                                {
                                    image = part.TG;
                                }
                            }
                        }
                    }
                }
                if (image != null)
                {
                    if (part.IJ == ImageLayout.Horizontal)
                    {
                        int frameWidth = image.CB / part.PF;
                        return new DJ(frameWidth, image.DB);
                    }
                    int frameHeight = image.DB / part.PF;
                    return new DJ(image.CB, frameHeight);
                }
            }
            return DJ.K;
        }

        /// <summary>
        /// True for ImageGlyph parts or for any part with a non-null ZG. It can therefore be true
        /// while GetGlyphSize returns DJ.K, for a part that has ZG but a different JJ.
        /// </summary>
        public static bool HasImageGlyph(CO part)
        {
            return ((part.JJ == GlyphType.ImageGlyph) || (part.ZG != null));
        }

        internal enum PartState
        {
            Normal = 0,
            Hot = 1,
            Pressed = 2,
            Disabled = 3,
            Focused = 4,
            Default = 5
        }
    
        #region Short names (MM)
        // The renderer (HF) and the skin (FG) call these painters by their short names.
        public static void H(QJ graphics, CO part, DJ bounds, int frame) => DrawBackground(graphics, part, bounds, frame);
        /// <summary>
        /// Each short overload forwards its arguments unchanged and in the same order, so H, L and
        /// U keep the overload sets of their long-named targets.
        /// </summary>
        public static void H(QJ graphics, CO part, DJ bounds, ContentAlignment alignment, int frame) => DrawBackground(graphics, part, bounds, alignment, frame);
        public static void J(QJ graphics, CO part, DJ bounds, int frame) => DrawGlyph(graphics, part, bounds, frame);
        public static void K(QJ graphics, CO part, DJ bounds, int frame) => DrawClearedBackground(graphics, part, bounds, frame);
        public static void L(QJ graphics, CO part, DJ bounds, FJ font, string text, uint flags, bool drawShadow, TI textColor, TI fallbackColor) => DrawText(graphics, part, bounds, font, text, flags, drawShadow, textColor, fallbackColor);
        public static void L(QJ graphics, CO part, DJ bounds, FJ font, string text, uint flags, bool drawShadow, TI textColor) => DrawText(graphics, part, bounds, font, text, flags, drawShadow, textColor);
        public static FJ N(CO part) => GetFont(part);
        public static TI P(CO part, TI defaultColor) => GetTextColor(part, defaultColor);
        public static void S(QJ graphics, CO part, DJ bounds, string text, FJ font, uint flags) => DrawTextOrFocus(graphics, part, bounds, text, font, flags);
        public static void T(QJ graphics, CO part, DJ bounds, string text, FJ font, uint flags, int glowSize) => DrawTextOrFocus(graphics, part, bounds, text, font, flags, glowSize);
        public static RJ U(CO part) => GetImage(part);
        public static RJ U(CO part, DJ bounds) => GetImage(part, bounds);
        public static DJ V(CO part) => GetFrameSize(part);
        public static DJ W(CO part, DJ bounds) => GetGlyphBounds(part, bounds);
        public static DJ X(CO part) => GetGlyphSize(part);
        #endregion
}
}
