/*
 * Declares a settable boolean A and a read-only boolean B.
 */
namespace A;
internal interface PF
{
	bool A { get; set; }

	bool B { get; }
}
