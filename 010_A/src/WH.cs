/*
 * Declares a method A taking BH and a settable boolean B.
 */
namespace A;
internal interface WH
{
	void A(BH A);

	bool B { get; set; }
}
