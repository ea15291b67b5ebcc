/*
 * Converts between WinForms KnownColor system colours and CH colour indices through two tables
 * built once in the static constructor. E masks the KnownColor to six bits and reads a 64-slot
 * forward table; F reads a 31-slot reverse table directly by the CH value. The two are not exact
 * inverses, because several KnownColor pairs share one index and the reverse table keeps only the
 * last one written.
 */
using System.Drawing;





namespace A

{
	///<summary>

	/// Maps KnownColor values to CH colour table indices and back.

	///</summary>

	///<remarks>

	/// KnownColor values are masked to their low six bits before lookup,

	/// so the newer system colours (ButtonFace to MenuHighlight) land at

	/// indices 40 to 46.

	///</remarks>

	internal sealed class DH

    {

        const int KnownColorMask = 0x0000003f;

        /// <summary>
        /// Size of the reverse table: 31 slots for indices 0 to 30, so F throws
        /// IndexOutOfRangeException for any CH value outside that range.
        /// </summary>
        const int ColorCount = 0x0000001f;

        /// <summary>
        /// Forward table indexed by the masked KnownColor value; slots left unset read as 0.
        /// </summary>
        static int[] s_aToColor;

        static int[] s_aToKnownColor;



        static DH()

        {



            // Sixty-four slots cover every value the six-bit mask can produce, so E can never
            // index out of range.
            s_aToColor = new int[64];



            // These system colours are stored without the mask, which relies on their enum values
            // being below 64; E still masks them, and masking leaves such values unchanged.
            s_aToColor[(int) KnownColor.ActiveBorder] = 10;

            s_aToColor[(int) KnownColor.ActiveCaption] = 2;

            s_aToColor[(int) KnownColor.ActiveCaptionText] = 9;

            s_aToColor[(int) KnownColor.AppWorkspace] = 12;

            s_aToColor[(int) KnownColor.Control] = 15;

            s_aToColor[(int) KnownColor.ControlDark] = 16;

            s_aToColor[(int) KnownColor.ControlDarkDark] = 21;

            s_aToColor[(int) KnownColor.ControlLight] = 22;

            s_aToColor[(int) KnownColor.ControlLightLight] = 20;

            s_aToColor[(int) KnownColor.ControlText] = 18;

            s_aToColor[(int) KnownColor.Desktop] = 1;

            s_aToColor[(int) KnownColor.GrayText] = 17;

            s_aToColor[(int) KnownColor.Highlight] = 13;

            s_aToColor[(int) KnownColor.HighlightText] = 14;

            s_aToColor[(int) KnownColor.HotTrack] = 26;

            s_aToColor[(int) KnownColor.InactiveBorder] = 11;

            s_aToColor[(int) KnownColor.InactiveCaption] = 3;

            s_aToColor[(int) KnownColor.InactiveCaptionText] = 19;

            s_aToColor[(int) KnownColor.Info] = 24;

            s_aToColor[(int) KnownColor.InfoText] = 23;

            s_aToColor[(int) KnownColor.Menu] = 4;

            s_aToColor[(int) KnownColor.MenuText] = 7;

            s_aToColor[(int) KnownColor.ScrollBar] = 0;

            s_aToColor[(int) KnownColor.Window] = 5;

            s_aToColor[(int) KnownColor.WindowFrame] = 6;

            s_aToColor[(int) KnownColor.WindowText] = 8;



            s_aToColor[(int) KnownColor.ButtonFace & KnownColorMask] = 15;

            s_aToColor[(int) KnownColor.ButtonHighlight & KnownColorMask] = 20;

            s_aToColor[(int) KnownColor.ButtonShadow & KnownColorMask] = 16;

            s_aToColor[(int) KnownColor.GradientActiveCaption & KnownColorMask] = 27;

            s_aToColor[(int) KnownColor.GradientInactiveCaption & KnownColorMask] = 28;

            s_aToColor[(int) KnownColor.MenuBar & KnownColorMask] = 30;

            s_aToColor[(int) KnownColor.MenuHighlight & KnownColorMask] = 29;




            // Reverse table; index 25 is never assigned, so F returns (KnownColor)0 for it, which
            // names no KnownColor member.
            s_aToKnownColor = new int[ColorCount];



            s_aToKnownColor[10] = (int) KnownColor.ActiveBorder;

            s_aToKnownColor[2] = (int) KnownColor.ActiveCaption;

            s_aToKnownColor[9] = (int) KnownColor.ActiveCaptionText;

            s_aToKnownColor[12] = (int) KnownColor.AppWorkspace;

            s_aToKnownColor[15] = (int) KnownColor.Control;

            s_aToKnownColor[16] = (int) KnownColor.ControlDark;

            s_aToKnownColor[21] = (int) KnownColor.ControlDarkDark;

            s_aToKnownColor[22] = (int) KnownColor.ControlLight;

            s_aToKnownColor[20] = (int) KnownColor.ControlLightLight;

            s_aToKnownColor[18] = (int) KnownColor.ControlText;

            s_aToKnownColor[1] = (int) KnownColor.Desktop;

            s_aToKnownColor[17] = (int) KnownColor.GrayText;

            s_aToKnownColor[13] = (int) KnownColor.Highlight;

            s_aToKnownColor[14] = (int) KnownColor.HighlightText;

            s_aToKnownColor[26] = (int) KnownColor.HotTrack;

            s_aToKnownColor[11] = (int) KnownColor.InactiveBorder;

            s_aToKnownColor[3] = (int) KnownColor.InactiveCaption;

            s_aToKnownColor[19] = (int) KnownColor.InactiveCaptionText;

            s_aToKnownColor[24] = (int) KnownColor.Info;

            s_aToKnownColor[23] = (int) KnownColor.InfoText;

            s_aToKnownColor[4] = (int) KnownColor.Menu;

            s_aToKnownColor[7] = (int) KnownColor.MenuText;

            s_aToKnownColor[0] = (int) KnownColor.ScrollBar;

            s_aToKnownColor[5] = (int) KnownColor.Window;

            s_aToKnownColor[6] = (int) KnownColor.WindowFrame;

            s_aToKnownColor[8] = (int) KnownColor.WindowText;



            // These writes overwrite indices 15, 20 and 16 set above, so F returns ButtonFace,
            // ButtonHighlight and ButtonShadow rather than Control, ControlLightLight and
            // ControlDark; for example, E(KnownColor.Control) gives 15, and F of that gives
            // ButtonFace.
            s_aToKnownColor[15] = (int) KnownColor.ButtonFace;

            s_aToKnownColor[20] = (int) KnownColor.ButtonHighlight;

            s_aToKnownColor[16] = (int) KnownColor.ButtonShadow;

            s_aToKnownColor[27] = (int) KnownColor.GradientActiveCaption;

            s_aToKnownColor[28] = (int) KnownColor.GradientInactiveCaption;

            s_aToKnownColor[30] = (int) KnownColor.MenuBar;

            s_aToKnownColor[29] = (int) KnownColor.MenuHighlight;

        }




        /// <summary>
        /// A KnownColor whose low six bits hit an unfilled slot yields 0, and two values with the
        /// same low six bits yield the same index, so the result is meaningful only for the system
        /// colours filled in above.
        /// </summary>
        public static CH E(KnownColor color)

        {

            return (CH) s_aToColor[(int) color & KnownColorMask];

        }




        /// <summary>
        /// Casts the CH value straight to an index, with no range check or masking.
        /// </summary>
        public static KnownColor F(CH color)

        {

            return (KnownColor) s_aToKnownColor[(int) color];

        }

	}

}
