/*
 * Builds, encrypts, decrypts and checks product license keys for a System.ComponentModel License
 * subclass. Constructors that issue a key compute a Base64 MD5 checksum over the organization,
 * licensee, product and extra data. They then join the date, those fields and the checksum into
 * newline-separated text and Triple DES encrypt it with key bytes from A(version). The key-parsing
 * constructor reverses this, splitting the decrypted text back into fields and flagging the
 * instance invalid on any failure. IsValid recomputes the checksum, and IsExpired picks its rule
 * by testing the free, product trial and vendor trial forms in that order.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Security.Cryptography;
using System.Text;

namespace AquaSkin.Licensing
{
	internal sealed partial class ProductLicense : License
	{
		#region Fields

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime issueDate;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string licensee;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string organization;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string product;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string extraData;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string checksum;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string licenseKey;

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int keyVersion;

		/// <summary>
		/// Set only by the key-parsing constructor when decryption or parsing throws; every check
		/// method returns false while it is set.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private bool invalid;

		#endregion

		#region Constructors

		/// <summary>
		/// Issues a key for the given licensee with fixed organization and product values; the
		/// payload field order must match the indexes the key-parsing constructor reads back.
		/// </summary>
		[DebuggerHidden]
		internal ProductLicense(Type type, String licenseeName, int version)
		{
			this.issueDate = OR.A();
			this.organization = "TelsaNex";
			this.licensee = licenseeName;
			this.product = "AquaSkin";
			this.extraData = "";
			this.keyVersion = version;
			string M = string.Format("{0:dd}-{1:MM}-{2:yy}", issueDate.Day, issueDate.Month, issueDate.Year);
			// The checksum covers only the four text fields, not the date, so IsValid can
			// recompute it from parsed fields alone.
			this.checksum = this.ComputeHash(string.Concat(new string[]
			{
				this.organization,
				this.licensee,
				this.product,
				this.extraData
			}));
			// Payload lines in order: bracketed date, licensee, organization, product, checksum,
			// extra data.
			this.licenseKey = this.Encrypt(string.Format("[{0}]\n{1}\n{2}\n{3}\n{4}\n{5}", new object[]
			{
				M,
				this.licensee,
				this.organization,
				this.product,
				this.checksum,
				this.extraData
			}), this.A(version));
		}

		[DebuggerHidden]
		internal ProductLicense(Type type, int version)
		{
			this.issueDate = OR.A();
			this.organization = "TelsaNex";
			// The licensee comes from LR.A(type), the same call IsValid(type) compares against,
			// ignoring case.
			this.licensee = LR.A(type);
			this.product = "AquaSkin";
			this.extraData = "";
			this.keyVersion = version;
			string M = string.Format("{0:dd}-{1:MM}-{2:yy}", issueDate.Day, issueDate.Month, issueDate.Year);
			this.checksum = this.ComputeHash(string.Concat(new string[]
			{
				this.organization,
				this.licensee,
				this.product,
				this.extraData
			}));
			this.licenseKey = this.Encrypt(string.Format("[{0}]\n{1}\n{2}\n{3}\n{4}\n{5}", new object[]
			{
				M,
				this.licensee,
				this.organization,
				this.product,
				this.checksum,
				this.extraData
			}), this.A(version));
		}

		[DebuggerHidden]
		internal ProductLicense(String key, int version)
		{
			this.licenseKey = key;
			this.checksum = "";
			this.extraData = "";
			this.keyVersion = version;
			// Any exception here lands in the catch: bad Base64, a wrong key or padding, fewer
			// than five lines, or non-numeric date parts. Fields not yet assigned keep their
			// defaults.
			try
			{
				string s = this.Decrypt(this.licenseKey, this.A(version));
				string[] array = s.Split(new char[]
				{
					'\n'
				});
				string[] array2 = array[0].Split(new char[]
				{
					','
				});
				// First-line parts are read as day, month, year by index, so "d,m,y" becomes new
				// DateTime(y, m, d).
				this.issueDate = new DateTime(int.Parse(array2[2]), int.Parse(array2[1]), int.Parse(array2[0]));
				this.licensee = array[1];
				this.organization = array[2];
				this.product = array[3];
				this.checksum = array[4];
                // Extra data is optional; a five-line payload leaves it as the empty string set
                // above.
                if (array.Length > 5)
                {
                    this.extraData = array[5];
                }
            }
			catch
			{
				this.invalid = true;
			}
		}

		[DebuggerHidden]
		internal ProductLicense(string licenseeName, string organizationName, string productName, int version)
		{
			this.extraData = "";
			this.issueDate = OR.A();
			this.organization = AS.A(QP.A(organizationName));
			// Replacing line breaks keeps each field on one payload line. Without it, a name
			// containing a line break would shift every later field when the key is parsed.
			this.organization = this.organization.Replace('\n', '_');
			this.licensee = QP.A(licenseeName);
			this.licensee = this.licensee.Replace('\n', '_');
			this.product = AS.A(QP.A(productName));
			this.product = this.product.Replace('\n', '_');
			this.keyVersion = version;
			string M = string.Format("{0:dd}-{1:MM}-{2:yy}", issueDate.Day, issueDate.Month, issueDate.Year);
			this.checksum = this.ComputeHash(string.Concat(new string[]
			{
				this.organization,
				this.licensee,
				this.product,
				this.extraData
			}));
			this.licenseKey = this.Encrypt(string.Format("[{0}]\n{1}\n{2}\n{3}\n{4}\n{5}", new object[]
			{
				M,
				this.licensee,
				this.organization,
				this.product,
				this.checksum,
				this.extraData
			}), this.A(version));
		}

		[DebuggerHidden]
		internal ProductLicense(string licenseeName, string organizationName, string productName, string extra, int version)
		{
			this.issueDate = OR.A();
			this.organization = AS.A(QP.A(organizationName));
			this.organization = this.organization.Replace('\n', '_');
			this.licensee = QP.A(licenseeName);
			this.licensee = this.licensee.Replace('\n', '_');
			this.product = AS.A(QP.A(productName));
			this.product = this.product.Replace('\n', '_');
			this.extraData = QP.A(extra);
			this.keyVersion = version;
			string M = string.Format("{0:dd}-{1:MM}-{2:yy}", issueDate.Day, issueDate.Month, issueDate.Year);
			this.checksum = this.ComputeHash(string.Concat(new string[]
			{
				this.organization,
				this.licensee,
				this.product,
				this.extraData
			}));
			this.licenseKey = this.Encrypt(string.Format("[{0}]\n{1}\n{2}\n{3}\n{4}\n{5}", new object[]
			{
				M,
				this.licensee,
				this.organization,
				this.product,
				this.checksum,
				this.extraData
			}), this.A(version));
		}

		#endregion

		#region Class Methods

		[DebuggerHidden]
		public override void Dispose()
		{
			// Clears the decoded fields but keeps licenseKey, keyVersion and the invalid flag.
			this.issueDate = DateTime.MinValue;
			this.licensee = null;
			this.organization = null;
			this.product = null;
			this.checksum = null;
			this.extraData = null;
		}

		[DebuggerHidden]
		internal bool IsValid(Type type)
		{
			bool result;
			if (!this.invalid)
			{
				// With a type, the licensee must also match LR.A(type) ignoring case. A null type
				// skips that check, which is how IsExpired calls it.
				if (type != null)
				{
					// Organization and product are each compared with the whole ProductNames
					// string, not with its individual entries.
					result = (this.checksum == this.ComputeHash(string.Concat(new string[]
					{
						this.organization,
						this.licensee,
						this.product,
						this.extraData
					})) && (!(this.organization == this.ProductNames)) && (!(this.product == this.ProductNames)) && this.EqualsIgnoreCase(LR.A(type), this.licensee));
				}
				else
				{
					result = ((this.checksum == this.ComputeHash(string.Concat(new string[]
					{
						this.organization,
						this.licensee,
						this.product,
						this.extraData
					}))) && (!(this.organization == this.ProductNames)) && (!(this.product == this.ProductNames)));
				}
			}
			else
			{
				result = false;
			}
			return result;
		}

		[DebuggerHidden]
		internal bool IsProductTrial()
		{
			bool result;
			if (!this.invalid)
			{
				// The three license forms differ only in the organization text; in each, the
				// product must match the same name.
				result = (this.EqualsIgnoreCase(this.organization, "AquaSkin") && this.EqualsIgnoreCase(this.product, "AquaSkin"));
			}
			else
			{
				result = false;
			}
			return result;
		}

		[DebuggerHidden]
		internal bool IsFree()
		{
			bool result;
			if (!this.invalid)
			{
				result = (this.EqualsIgnoreCase(this.organization, "Free License") && this.EqualsIgnoreCase(this.product, "AquaSkin"));
			}
			else
			{
				result = false;
			}
			return result;
		}

		[DebuggerHidden]
		internal bool IsVendorTrial()
		{
			bool result;
			if (!this.invalid)
			{
				result = (this.EqualsIgnoreCase(this.organization, "TelsaNex") && this.EqualsIgnoreCase(this.product, "AquaSkin"));
			}
			else
			{
				result = false;
			}
			return result;
		}

		[DebuggerHidden]
		internal bool IsExpired()
		{
			bool result;
			// Order matters: a free license returns false before any period is checked, and a
			// trial form returns its period test without reaching IsValid.
			if (IsFree())
			{
				result = false;
				return result;
			}
			if (this.IsProductTrial())
			{
				// Worked case: a product-trial key issued 30 days ago gives 30 < 120, so true. The
				// same age as a vendor trial gives 30 < 20, so false.
				result = ((OR.A() - this.issueDate) < new TimeSpan(120, 0, 0, 0));
				return result;
			}
			if (this.IsVendorTrial())
			{
				result = ((OR.A() - this.issueDate) < new TimeSpan(20, 0, 0, 0));
				return result;
			}
			// Any other form is judged by IsValid without a type: false when the checksum matches,
			// true otherwise, including for keys that failed to parse.
			if (this.IsValid(null))
			{
				result = false;
				return result;
			}
			result = true;
			return result;
		}

		[DebuggerHidden]
		private string ComputeHash(string text)
		{
			string result;
			try
			{
				MD5CryptoServiceProvider mD5CryptoServiceProvider = new MD5CryptoServiceProvider();
				try
				{
					// MD5's 16-byte digest becomes a 24-character Base64 string.
					byte[] array = mD5CryptoServiceProvider.ComputeHash(Encoding.UTF8.GetBytes(text));
					result = Convert.ToBase64String(array);
				}
				finally
				{
					if (mD5CryptoServiceProvider != null)
					{
						((IDisposable)mD5CryptoServiceProvider).Dispose();
					}
				}
			}
			catch
			{
				// If hashing throws, this falls back to the stored checksum field.
				result = this.checksum;
			}
			return result;
		}

		[DebuggerHidden]
		private string Encrypt(string text, byte[] key)
		{
			TripleDESCryptoServiceProvider tripleDESCryptoServiceProvider = new TripleDESCryptoServiceProvider();
			// The Key setter accepts 16- or 24-byte keys and throws otherwise. ECB with the
			// provider's default PKCS7 padding makes the same text always produce the same key.
			tripleDESCryptoServiceProvider.Key = key;
			tripleDESCryptoServiceProvider.Mode = CipherMode.ECB;
			byte[] bytes = Encoding.UTF8.GetBytes(text);
			return Convert.ToBase64String(tripleDESCryptoServiceProvider.CreateEncryptor().TransformFinalBlock(bytes, 0, bytes.Length));
		}

		[DebuggerHidden]
		private string Decrypt(string text, byte[] key)
		{
			TripleDESCryptoServiceProvider tripleDESCryptoServiceProvider = new TripleDESCryptoServiceProvider();
			tripleDESCryptoServiceProvider.Key = key;
			tripleDESCryptoServiceProvider.Mode = CipherMode.ECB;
			// Throws FormatException on bad Base64, or CryptographicException on a wrong key or
			// padding; the key-parsing constructor catches both.
			byte[] array = Convert.FromBase64String(text);
			return Encoding.UTF8.GetString(tripleDESCryptoServiceProvider.CreateDecryptor().TransformFinalBlock(array, 0, array.Length));
		}

		[DebuggerHidden]
		private bool EqualsIgnoreCase(string first, string second)
		{
			// Ordinal comparison ignoring case, so "abc" against "ABC" gives 0 and returns true;
			// two nulls also compare as equal.
			return string.Compare(first, second, StringComparison.OrdinalIgnoreCase) == 0;
		}

		#endregion

		#region Properties

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal string ProductNames
		{
			get
			{
				// A single semicolon-separated string; IsValid rejects an organization or product
				// only when it equals this full text.
				return "AquaSkin;Analyzer;AverageFinder;MedianFilter;BiquadFilter;LogarithmicFilter";
			}
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal int KeyVersion
		{
			get
			{
				return this.keyVersion;
			}
		}

		/// <summary>
		/// Overrides License.LicenseKey and returns the Base64 key, either as passed in or as
		/// generated.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		public override string LicenseKey
		{
			get
			{
				return this.licenseKey;
			}
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal DateTime IssueDate
		{
			get
			{
				return this.issueDate;
			}
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal string Licensee
		{
			get
			{
				return this.licensee;
			}
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal string Organization
		{
			get
			{
				return this.organization;
			}
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal string ExtraData
		{
			get
			{
				return this.extraData;
			}
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal string Product
		{
			get
			{
				return this.product;
			}
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal string Checksum
		{
			get
			{
				return this.checksum;
			}
		}

		#endregion
	}
}
