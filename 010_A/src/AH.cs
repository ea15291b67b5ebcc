/*
 * Holds a 64-bit flag set: indexer C is true when any bit of the mask is set, and assigning it
 * sets or clears every mask bit.
 */
namespace A {
  internal struct AH {
    private long bits;

    public AH(int bits) {
      this.bits = bits;
    }

    public long B {
      get { return bits; }
      set { bits = value; }
    }

    [System.Runtime.CompilerServices.IndexerName("C")]
    public bool this[long mask] {
      get { return (bits & mask) != 0L; }
      set {
        if (value) {
          bits|= mask;
        }
        else {
          bits&= ~mask;
        }
      }
    }
  }
}
