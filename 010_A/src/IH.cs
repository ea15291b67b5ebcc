/*
 * Builds a fixed set of HH groupings once in the static constructor and exposes them as shared
 * arrays and as single values. P picks an array by GH layout and falls back to a one-entry, all-E
 * table for any other layout. The properties Q to V return the same arrays directly, and W to EB
 * return single entries or two-entry pairs. Every entry repeats its first FH in A and B and its
 * second in C and D.
 */
namespace A

{
	///<summary>

	/// Lookup tables of HH entries, selected by a GH value.

	///</summary>

	internal sealed class IH

    {

		private static HH[] s_aDefault;

		private static HH[] s_aTableD;

		private static HH[] s_aTableC;

		private static HH[] s_aTableE;

		private static HH[] s_aTableF;

		private static HH[] s_aTableG;

		private static HH[] s_aPair1;

		private static HH[] s_aPair2;

		private static HH			s_oAllD;

		private static HH			s_oAllE;

		private static HH			s_oAllC;

		private static HH			s_oBE;

		private static HH			s_oDC;

		private static HH			s_oCD;

		private static HH			s_oEB;





        static IH()

        {

            s_aDefault = new HH[1];

            s_aDefault[ 0 ] = new HH(FH.E, FH.E, FH.E, FH.E);



            s_aTableD = new HH[1];

            s_aTableD[ 0 ] = new HH(FH.D, FH.D, FH.C, FH.C);



            // Same contents as s_aPair2 but a separate array, so changing an element of one does
            // not change the other.
            s_aTableC = new HH[2];

            s_aTableC[ 0 ] = new HH( FH.D, FH.D, FH.C, FH.C );

            s_aTableC[ 1 ] = new HH( FH.E, FH.E, FH.B, FH.B );



            // The E, F and G tables share the same first entries: F is the first three entries of
            // G, and E is F with a second all-A entry added.
            s_aTableE = new HH[4];

            s_aTableE[ 0 ] = new HH( FH.B, FH.B, FH.E, FH.E );

            s_aTableE[ 1 ] = new HH( FH.C, FH.C, FH.D, FH.D );

            s_aTableE[ 2 ] = new HH( FH.A, FH.A, FH.A, FH.A );

            s_aTableE[ 3 ] = new HH( FH.A, FH.A, FH.A, FH.A );



            s_aTableF = new HH[3];

            s_aTableF[ 0 ] = new HH( FH.B, FH.B, FH.E, FH.E );

            s_aTableF[ 1 ] = new HH( FH.C, FH.C, FH.D, FH.D );

            s_aTableF[ 2 ] = new HH( FH.A, FH.A, FH.A, FH.A );



            s_aTableG = new HH[5];

            s_aTableG[ 0 ] = new HH( FH.B, FH.B, FH.E, FH.E );

            s_aTableG[ 1 ] = new HH( FH.C, FH.C, FH.D, FH.D );

            s_aTableG[ 2 ] = new HH( FH.A, FH.A, FH.A, FH.A );

            s_aTableG[ 3 ] = new HH( FH.D, FH.D, FH.C, FH.C );

            s_aTableG[ 4 ] = new HH( FH.E, FH.E, FH.B, FH.B );



            s_aPair1 = new HH[2];

            s_aPair1[ 0 ] = new HH( FH.B, FH.B, FH.E, FH.E );

            s_aPair1[ 1 ] = new HH( FH.C, FH.C, FH.D, FH.D );



            s_aPair2 = new HH[2];

            s_aPair2[ 0 ] = new HH( FH.D, FH.D, FH.C, FH.C );

            s_aPair2[ 1 ] = new HH( FH.E, FH.E, FH.B, FH.B );



            s_oAllD = new HH(FH.D, FH.D, FH.D, FH.D);

            s_oAllE = new HH(FH.E, FH.E, FH.E, FH.E);

            s_oAllC = new HH(FH.C, FH.C, FH.C, FH.C);

            s_oBE = new HH(FH.B, FH.B, FH.E, FH.E);

            s_oDC = new HH(FH.D, FH.D, FH.C, FH.C);

            s_oCD = new HH(FH.C, FH.C, FH.D, FH.D);

            s_oEB = new HH(FH.E, FH.E, FH.B, FH.B);

        }




        /// <summary>
        /// Tests the layouts in the order C, D, F, E, G and returns the stored array itself, so
        /// writing one of its elements changes it for every later call with that layout. For
        /// example, P(GH.F) returns the three-entry table whose last entry is all FH.A.
        /// </summary>
        public static HH[] P(GH layout)

        {

            if (layout == GH.C)

            {

                return s_aTableC;

            }



            

			if (layout == GH.D)

            {

                return s_aTableD;

            }



            

			if (layout == GH.F)

            {

                return s_aTableF;

            }



            

			if (layout == GH.E)

            {

                return s_aTableE;

            }



            

			if (layout == GH.G)

            {

                return s_aTableG;

            }



            // Reached for every GH value not tested above, giving a single entry of four FH.E.
            return s_aDefault;

		}

		


		/// <summary>
		/// Q to V return the same arrays P selects, without going through the layout test; Q is the
		/// fallback table.
		/// </summary>
		public static HH[]	Q

        {

            get

            {

                return s_aDefault;

            }

        }



        

		public static HH[]	R

        {

            get

            {

                return s_aTableD;

            }

        }



        

		public static HH[]	S

        {

            get

            {

                return s_aTableC;

            }

        }



        

		public static HH[]	T

        {

            get

            {

                return s_aTableE;

            }

        }



        

		public static HH[]	U

        {

            get

            {

                return s_aTableF;

            }

        }



        

		public static HH[]	V

        {

            get

            {

                return s_aTableG;

            }

        }



        

		/// <summary>
		/// HH is a struct, so the single-entry properties from here on return copies; changing a
		/// returned value leaves the stored one untouched.
		/// </summary>
		public static HH			W

        {

            get

            {

                return s_oAllD;

            }

        }



        

		public static HH			X

        {

            get

            {

                return s_oAllE;

            }

        }



        

		public static HH			Y

        {

            get

            {

                return s_oAllC;

            }

        }



        

		public static HH			Z

        {

            get

            {

                return s_oBE;

            }

        }



        

		public static HH			AB

        {

            get

            {

                return s_oDC;

            }

        }



        

		public static HH			BB

        {

            get

            {

                return s_oCD;

            }

        }



        

		public static HH			CB

        {

            get

            {

                return s_oEB;

            }

        }



        

		/// <summary>
		/// DB and EB return the pair arrays themselves, unlike the single-value properties above.
		/// </summary>
		public static HH[]	DB

        {

            get

            {

                return s_aPair1;

            }

        }



        

		public static HH[]	EB

        {

            get

            {

                return s_aPair2;

            }

        }

	}

}
