/*
 * Holds a 32-bit flag set: indexer C is true when any bit of the mask is set, and assigning it
 * sets or clears every mask bit.
 */
namespace A {
  internal struct ZG {
    private int bits;

    public ZG(int bits) {
      this.bits = bits;
    }

    public int B {
      get { return bits; }
      set { bits = value; }
    }

    [System.Runtime.CompilerServices.IndexerName("C")]
    public bool this[int mask] {
      get { return (bits & mask) != 0; }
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
