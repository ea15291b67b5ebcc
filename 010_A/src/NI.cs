/*
 * Holds one entry's directory, names, caption, description, version, group, date and font size.
 * Every string starts empty except osf, which starts as "1.0", so ToString and Y have non-null
 * text unless a setter stores null. Clone goes through the private copy constructor, which makes
 * new string instances with string.Copy and copies the date, group and font size directly.
 */
namespace A
{
	using System;
	using TelsaNex.VisualStyles;
	internal sealed class NI : ICloneable
	{
		private string oDisplayName;
		private string oFullPath;
		private string oName;
		private string oFileName;
		private string oTitleBarCaption;
		private string oDirectoryName;
		private string odes;
		private string oVersion;
		private string osf;
		private int oGroup;
		private DateTime oDate;
		private FontSize oFontSize;
		public NI(string ap)
		{
			oDirectoryName = ap;
			oDisplayName = "";
			oFileName = "";
			oFullPath = "";
			oName = "";
			oTitleBarCaption = "";
			oVersion = "";
			odes = "";
			osf = "1.0";
			oDate = System.DateTime.Today;
			oFontSize = FontSize.NormalSize;
		}
		private NI(NI ap)
		{
			oDisplayName = string.Copy(ap.oDisplayName);
			oTitleBarCaption = string.Copy(ap.oTitleBarCaption);
			oDirectoryName = string.Copy(ap.oDirectoryName);
			oFileName = string.Copy(ap.oFileName);
			oFullPath = string.Copy(ap.oFullPath);
			oName = string.Copy(ap.oName);
			odes = string.Copy(ap.odes);
			oVersion = string.Copy(ap.oVersion);
			osf = string.Copy(ap.osf);
			oDate = ap.oDate;
			oGroup = ap.oGroup;
			oFontSize = ap.oFontSize;
		}
		public override string ToString()
		{
			// Compares display name and caption without regard to case. If they match, only the
			// display name is returned with its first character upper-cased; otherwise the caption
			// follows in brackets, so "blue" with "Office" gives "Blue (Office)". The display name
			// must not be empty, because its first character is indexed.
			if(string.Compare(oDisplayName, oTitleBarCaption, true) == 0)
				return string.Format("{0}{1}", char.ToUpperInvariant(oDisplayName[0]), oDisplayName.Substring(1));
			else
				return string.Format("{0}{1} ({2})", char.ToUpperInvariant(oDisplayName[0]), oDisplayName.Substring(1), oTitleBarCaption);
		}

		internal string M
		{
			get
			{
				return oDirectoryName;
			}
			set
			{
				oDirectoryName = value;
			}
		}
		internal string N
		{
			get
			{
				return oFileName;
			}
			set
			{
				oFileName = value;
			}
		}
		public string O
		{
			get
			{
				return oDisplayName;
			}
			set
			{
				oDisplayName = value;
			}
		}
		public string P
		{
			get
			{
				return oFullPath;
			}
			set
			{
				oFullPath = value;
			}
		}
		public string Q
		{
			get
			{
				return oName;
			}
			set
			{
				oName = value;
			}
		}
		public string R
		{
			get
			{
				return odes;
			}
			set
			{
				odes = value;
			}
		}
		public string S
		{
			get
			{
				return oVersion;
			}
			set
			{
				oVersion = value;
			}
		}
		public string T
		{
			get
			{
				return osf;
			}
			set
			{
				osf = value;
			}
		}
		public int U
		{
			get
			{
				return oGroup;
			}
			set
			{
				oGroup = value;
			}
		}
		public DateTime V
		{
			get
			{
				return oDate;
			}
			set
			{
				oDate = value;
			}
		}
		public string W
		{
			get
			{
				return oTitleBarCaption;
			}
			set
			{
				oTitleBarCaption = value;
			}
		}
		public bool X { get {	return oFontSize == FontSize.NormalSize; } }
		/// <summary>
		/// True when the caption begins with "compact" in any letter case, such as "Compact Blue".
		/// </summary>
		public bool Y { get { return oTitleBarCaption.StartsWith("compact", StringComparison.OrdinalIgnoreCase); } }

		public FontSize Z
		{
			get { return oFontSize; }
			set { oFontSize = value; }
		}
		public object Clone()
		{
			return new NI(this);
		}
	}
}
