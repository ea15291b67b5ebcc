namespace AquaSkin.Licensing
{
	/// <summary>
	/// The short names (RF) under which QF checks a licence, and the key material.
	/// </summary>
	internal sealed partial class ProductLicense
	{
		/// <summary>
		/// The key material of a key version is not part of this source. The empty key given
		/// instead is refused by TripleDES, so no key is ever made, and every key read fails and
		/// leaves the licence invalid.
		/// </summary>
		private byte[] A(int version)
		{
			return new byte[0];
		}

		internal bool A(System.Type type) => IsValid(type);

		internal bool A() => IsProductTrial();

		internal bool C() => IsVendorTrial();

		internal bool D() => IsExpired();
	}
}
