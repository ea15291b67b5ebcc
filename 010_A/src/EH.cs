/*
 * Holds one TI entry for each of the 31 CH indices, built once by the static constructor. Entries
 * can be read by CH value, by KnownColor through DH.E, as the whole array, or through one named
 * property per slot. All of these read the same static array, so every caller sees the same
 * entries.
 */
using System.Drawing;




namespace A

{
	///<summary>

	/// Lookup table that maps CH colour indices to TI structures.

	///</summary>

	internal sealed class EH

    {

		/// <summary>
		/// B(CH) indexes this array with the CH value's integer, so a slot is found by that value,
		/// not by the order in which the constructor lists the CH members.
		/// </summary>
		private static TI[] s_aColors;



		static EH()

        {

            // Length 31 matches DH's reverse table, indices 0 to 30; a CH value outside that range
            // makes B throw IndexOutOfRangeException.
            s_aColors = new TI[31];



            s_aColors[0] = TI.W(CH.A);

            s_aColors[1] = TI.W(CH.B);

            s_aColors[2] = TI.W(CH.C);

            s_aColors[3] = TI.W(CH.D);

            s_aColors[4] = TI.W(CH.E);

            s_aColors[5] = TI.W(CH.F);

            s_aColors[6] = TI.W(CH.G);

            s_aColors[7] = TI.W(CH.H);

            s_aColors[8] = TI.W(CH.I);

            s_aColors[9] = TI.W(CH.J);

            s_aColors[10] = TI.W(CH.K);

            s_aColors[11] = TI.W(CH.L);

            s_aColors[12] = TI.W(CH.M);

            s_aColors[13] = TI.W(CH.N);

            s_aColors[14] = TI.W(CH.O);

            s_aColors[15] = TI.W(CH.P);

            s_aColors[16] = TI.W(CH.Q);

            s_aColors[17] = TI.W(CH.R);

            s_aColors[18] = TI.W(CH.S);

            s_aColors[19] = TI.W(CH.T);

            s_aColors[20] = TI.W(CH.U);

            s_aColors[21] = TI.W(CH.V);

            s_aColors[22] = TI.W(CH.W);

            s_aColors[23] = TI.W(CH.X);

            s_aColors[24] = TI.W(CH.Y);

            s_aColors[25] = TI.W(CH.Z);

            s_aColors[26] = TI.W(CH.AB);

            s_aColors[27] = TI.W(CH.BB);

            s_aColors[28] = TI.W(CH.CB);

            s_aColors[29] = TI.W(CH.DB);

            s_aColors[30] = TI.W(CH.EB);

        }




        /// <summary>
        /// No range check is made; the cast integer is used directly as the array index.
        /// </summary>
        public static TI B(CH color)

        {

            return s_aColors[(int) color];

        }




        /// <summary>
        /// Chains through DH.E, so even a KnownColor outside the system set returns an entry: the
        /// one at whatever index DH yields, which is 0 for an unfilled slot. For example,
        /// KnownColor.Control goes to index 15 and returns the same TI as B for index 15.
        /// </summary>
        public static TI B(KnownColor color)

        {

            return s_aColors[(int) DH.E(color)];

        }





        /// <summary>
        /// Returns the static array itself, not a copy, so writing an element through it changes
        /// what B and every named property return afterwards.
        /// </summary>
        public static TI[] C

        {

            get

            {

                return s_aColors;

            }

        }






        /// <summary>
        /// The named properties are offset from the CH names: D reads slot 0, built from CH.A, and
        /// each following letter reads the next slot.
        /// </summary>
        public static TI D

        {

            get

            {

                return s_aColors[0];

            }

        }



        public static TI E

        {

            get

            {

                return s_aColors[1];

            }

        }



        public static TI F

        {

            get

            {

                return s_aColors[2];

            }

        }



        public static TI G

        {

            get

            {

                return s_aColors[3];

            }

        }



        public static TI H

        {

            get

            {

                return s_aColors[4];

            }

        }



        public static TI I

        {

            get

            {

                return s_aColors[5];

            }

        }



        public static TI J

        {

            get

            {

                return s_aColors[6];

            }

        }



        public static TI K

        {

            get

            {

                return s_aColors[7];

            }

        }



        public static TI L

        {

            get

            {

                return s_aColors[8];

            }

        }



        public static TI M

        {

            get

            {

                return s_aColors[9];

            }

        }



        public static TI N

        {

            get

            {

                return s_aColors[10];

            }

        }



        public static TI O

        {

            get

            {

                return s_aColors[11];

            }

        }



        public static TI P

        {

            get

            {

                return s_aColors[12];

            }

        }



        public static TI Q

        {

            get

            {

                return s_aColors[13];

            }

        }



        public static TI R

        {

            get

            {

                return s_aColors[14];

            }

        }



        public static TI S

        {

            get

            {

                return s_aColors[15];

            }

        }



        public static TI T

        {

            get

            {

                return s_aColors[16];

            }

        }



        public static TI U

        {

            get

            {

                return s_aColors[17];

            }

        }



        public static TI V

        {

            get

            {

                return s_aColors[18];

            }

        }



        public static TI W

        {

            get

            {

                return s_aColors[19];

            }

        }



        public static TI X

        {

            get

            {

                return s_aColors[20];

            }

        }



        public static TI Y

        {

            get

            {

                return s_aColors[21];

            }

        }



        /// <summary>
        /// From here the letters drift further from CH: Z reads slot 22, built from CH.W, while the
        /// entry built from CH.Z is read by CB.
        /// </summary>
        public static TI Z

        {

            get

            {

                return s_aColors[22];

            }

        }



        public static TI AB

        {

            get

            {

                return s_aColors[23];

            }

        }



        public static TI BB

        {

            get

            {

                return s_aColors[24];

            }

        }



        public static TI CB

        {

            get

            {

                return s_aColors[25];

            }

        }





        /// <summary>
        /// DB reads slot 26, which the constructor fills from CH.AB.
        /// </summary>
        public static TI DB

        {

            get

            {

                return s_aColors[26];

            }

        }



        public static TI EB

        {

            get

            {

                return s_aColors[27];

            }

        }



        public static TI FB

        {

            get

            {

                return s_aColors[28];

            }

        }



        public static TI GB

        {

            get

            {

                return s_aColors[29];

            }

        }



        /// <summary>
        /// HB reads the last slot, 30, built from CH.EB; no property reads past it.
        /// </summary>
        public static TI HB

        {

            get

            {

                return s_aColors[30];

            }

        }

	}

}
