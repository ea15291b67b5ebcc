/*
 * Bundles four FH values, stored in constructor order as A, B, C and D.
 */
namespace A

{
	internal struct HH

    {

		public		FH			A;

		public		FH			B;

		public		FH			C;

		public		FH			D;



		public		HH			(	FH		first,

										FH		second,

										FH		third,

										FH		fourth)

		{

			this.A = first;

			this.B = second;

			this.C = third;

			this.D = fourth;

		}

	}

}
