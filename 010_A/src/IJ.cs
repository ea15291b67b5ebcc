/*
 * Loads a skin description from an XML file or stream into named part property collections and
 * named image entries, writes them back out as XML, and turns a part's properties into style
 * objects. Loading reads the root attributes into the info object and then walks the child
 * elements in one forward pass. After that pass it adds default parts and moves shared text
 * properties from the header and tab item parts up to their parent parts. W, U and V read the
 * loaded collections by uppercased property name, while X rewrites image names in both the part
 * properties and the image set before R saves them. The static P reads only the root attributes
 * and builds no instance.
 */
namespace A {

	using System;
	using System.IO;
	using System.Xml;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
	using TelsaNex.VisualStyles;

	/// <summary>
	/// Holds the cloned or loaded part, image and info collections and releases them through
	/// Dispose; after disposal L, M and N return null.
	/// </summary>
	internal class IJ : A, System.IDisposable {

		/// <summary>
		/// Version that the shorter R overloads write, and that Load uses when the root has no
		/// Version attribute.
		/// </summary>
		internal const string A = "6.0.0";

		internal const int B = 1;

		private JD parts;

		private LD images;

		private NI info;

		/// <summary>
		/// Every public constructor sets this to HJ.A. Load overrides it from the RenameMode
		/// attribute, X overrides it from its argument, and R writes it back out.
		/// </summary>
		private HJ renameMode;

		/// <summary>
		/// Stays null for instances built from another source until R is called.
		/// </summary>
		private string version;

		/// <summary>
		/// Empty for stream-loaded instances, which makes Load stamp DateTime.Today instead of a
		/// file's last write time.
		/// </summary>
		private string fileName;

		/// <summary>
		/// Zero unless Load finds a Revision attribute; R writes this field, not info.U.
		/// </summary>
		private int revision;

		private bool disposed = false;

		private IJ() {

		}

		/// <summary>
		/// Builds an instance from another source by cloning what it exposes as L, M and N; version
		/// and revision are left unset.
		/// </summary>
		public IJ(A source) {

			this.renameMode = HJ.A;

			this.info = (NI)source.L.Clone();
			this.parts = (JD)source.M.Clone();
			this.images = (LD)source.N.Clone();

			// With O "Blue" and W "Classic" on the cloned info, the file name becomes "Blue
			// (Classic).vssf".
			this.fileName = string.Format("{0} ({1}).vssf", info.O, info.W);
		}

		/// <summary>
		/// Throws FileNotFoundException before any reader is created. fileName must be set before
		/// Load, because Load passes it to NI and reads its last write time.
		/// </summary>
		public IJ(string path) {

			if(!File.Exists(path)) {
				throw new FileNotFoundException(path);
			}

			this.renameMode = HJ.A;

			this.fileName = path;

			this.parts = new JD();
			this.images = new LD();

			// Whitespace nodes are dropped so the element loop in Load does not step through them.
			using(XmlTextReader XTR = new XmlTextReader(path)) {
				XTR.WhitespaceHandling = WhitespaceHandling.None;
				this.Load(XTR);
			}
		}

		/// <summary>
		/// The empty fileName tells Load there is no file to take a timestamp from.
		/// </summary>
		public IJ(Stream stream) {
			this.fileName = "";

			this.renameMode = HJ.A;

			this.parts = new JD();
			this.images = new LD();

			using(XmlTextReader XTR = new XmlTextReader(stream)) {
				XTR.WhitespaceHandling = WhitespaceHandling.None;
				this.Load(XTR);
			}
		}

		/// <summary>
		/// O(false) does nothing, so the finalizer releases nothing; cleanup happens only through
		/// Dispose.
		/// </summary>
		~IJ() {
			O(false);
		}

		public string K {
			get { return this.version; }
		}

		public NI L {
			get { return this.info; }
		}

		public JD M {
			get { return this.parts; }
		}

		public LD N {
			get { return this.images; }
		}

		public void Dispose() {
			O(true);

			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Acts only on the first call with disposing true. It calls images.J and parts.I, clears
		/// the three references and sets disposed, so any later call returns at once.
		/// </summary>
		protected void O(bool disposing) {
			if(disposing && !this.disposed) {
				if(this.images != null) {
					this.images.J();
				}

				if(this.parts != null) {
					this.parts.I();
				}

				this.images = null;
				this.parts = null;
				this.info = null;

				this.disposed = true;
			}
		}

		/// <summary>
		/// Reads only the root Skin element's attributes into a new NI, without parsing parts or
		/// images. Unlike Load, a missing FontSize leaves Z as NI sets it, and the last write time
		/// is taken before the file is opened. A Revision that is not an integer makes int.Parse
		/// throw FormatException, and an unknown FontSize name makes Enum.Parse throw
		/// ArgumentException.
		/// </summary>
		public static NI P(string path) {
			DateTime lastWrite = File.GetLastWriteTime(path);

			using(XmlTextReader reader = new XmlTextReader(path)) {
				try {
					// A null resolver keeps the reader from fetching external DTDs or entities
					// that the file refers to.
					reader.XmlResolver = null;
					reader.WhitespaceHandling = WhitespaceHandling.None;
					// Skips the declaration and any comments, so IsStartElement checks the root
					// element.
					reader.MoveToContent();

					if(!reader.IsStartElement("Skin")) {
						throw new Exception("Invalid XML skin file");
					}

					NI result = new NI(path);

					string value;

					value = reader.GetAttribute("Name");
					if(value != null) {
						result.O = value;
					}

					value = reader.GetAttribute("Version");
					if(value != null) {
						result.S = value;
					}

					value = reader.GetAttribute("Revision");
					if(value != null) {
						result.U = int.Parse(value);
					}

					value = reader.GetAttribute("SkinVersion");
					if(value != null) {
						result.T = value;
					}

					value = reader.GetAttribute("ColorScheme");
					if(value != null) {
						result.W = value;
					}

					value = reader.GetAttribute("FontSize");
					if(value != null) {
						result.Z = (TelsaNex.VisualStyles.FontSize)Enum.Parse(typeof(TelsaNex.VisualStyles.FontSize), value);
					}

					value = reader.GetAttribute("Author");
					if(value != null) {
						result.Q = value;
					}

					value = reader.GetAttribute("URL");
					if(value != null) {
						result.R = value;
					}

					value = reader.GetAttribute("Description");
					if(value != null) {
						result.P = value;
					}

					result.V = lastWrite;

					return result;
				} finally {
					reader.Close();
				}
			}
		}

		/// <summary>
		/// Expects fileName, parts and images to be set already by the calling constructor. The
		/// reader is left closed whether loading succeeds or throws.
		/// </summary>
		private void Load(XmlTextReader XTR) {
			try {
				XTR.XmlResolver = null;
				XTR.MoveToContent();

				if(!XTR.IsStartElement("Skin")) {
					throw new Exception("Invalid XML skin file");
				}

				this.info = new NI(this.fileName);

				string value;

				value = XTR.GetAttribute("Name");
				if(value != null) {
					this.info.O = value;
				}

				// Version is kept in both the field and info.S. When it is absent only the field
				// gets IJ.A, so info.S keeps whatever NI starts with.
				this.version = XTR.GetAttribute("Version");
				if(this.version != null) {
					this.info.S = this.version;
				} else {
					this.version = IJ.A;
				}

				string revisionText = XTR.GetAttribute("Revision");
				if(revisionText != null) {
					this.revision = int.Parse(revisionText);
					this.info.U = this.revision;
				}

				value = XTR.GetAttribute("SkinVersion");
				if(value != null) {
					this.info.T = value;
				}

				value = XTR.GetAttribute("ColorScheme");
				if(value != null) {
					this.info.W = value;
				}

				value = XTR.GetAttribute("FontSize");
				// A missing FontSize falls back to NormalSize, so every loaded instance has Z set;
				// an unrecognised name still throws.
				if(value == null) {
					value = "NormalSize";
				}

				this.info.Z = (TelsaNex.VisualStyles.FontSize)Enum.Parse(typeof(TelsaNex.VisualStyles.FontSize), value);

				value = XTR.GetAttribute("Author");
				if(value != null) {
					this.info.Q = value;
				}

				value = XTR.GetAttribute("URL");
				if(value != null) {
					this.info.R = value;
				}

				value = XTR.GetAttribute("Description");
				if(value != null) {
					this.info.P = value;
				}

				if(this.fileName != "") {
					this.info.V = File.GetLastWriteTime(this.fileName);
				} else {
					this.info.V = DateTime.Today;
				}

				// Values other than Rename or Renumber are ignored, leaving the mode the
				// constructor set.
				value = XTR.GetAttribute("RenameMode");
				if(value == null) {
					this.renameMode = HJ.A;
				} else if(value == "Rename") {
					this.renameMode = HJ.C;
				} else if(value == "Renumber") {
					this.renameMode = HJ.B;
				}

				// Steps past the Skin start tag, so the reader rests on the first child node.
				XTR.ReadStartElement();

				string partName, imageName;
				string elementName;

				// A do-while is needed because ReadStartElement has already moved onto the first
				// child; a plain while(Read()) would skip that child.
				do {
					if(XTR.NodeType == XmlNodeType.Element) {
						// Element names are matched without regard to case by uppercasing them.
						// Elements with any other name, including the Data elements inside images,
						// fall through and are skipped.
						elementName = XTR.Name.ToUpperInvariant();

						switch(elementName) {
							case "GLOBALS":
								this.parts.F("GLOBALS", ReadAttributes(XTR));
								break;

							case "SYSMETRICS":
								this.parts.F("SYSMETRICS", ReadAttributes(XTR));
								break;

							case "PART":
								// The part's name comes from its first attribute, whatever that
								// attribute is called, and is uppercased; ReadPartAttributes then
								// leaves that attribute out. So <Part Name="Button" ...> is stored
								// under BUTTON only if Name is its first attribute.
								partName = XTR.GetAttribute(0).ToUpperInvariant();
								this.parts.F(partName, ReadPartAttributes(XTR));
								break;

							case "IMAGE":
								// Image names keep their case. When images.I(imageName) is true
								// the data is not read here, and the loop later passes over that
								// entry's Data element without storing it.
								imageName = XTR.GetAttribute(0);
								if(!this.images.I(imageName)) {
									this.images.F(imageName, ReadImageData(XTR));
								}
								break;
						}
					}
				} while(XTR.Read());

				//Take care of missing required part types/classes.

				if(!this.parts.G("SCROLLBAR")) {
					// When parts.G reports no SCROLLBAR, an empty KD is supplied; LABEL and
					// HEADER.HEADERSORTARROW get the same treatment below.
					this.parts.F("SCROLLBAR", new KD());
				}

				if(!this.parts.G("LABEL")) {
					this.parts.F("LABEL", new KD());
				}

				if(!this.parts.G("HEADER.HEADERSORTARROW")) {
					this.parts.F("HEADER.HEADERSORTARROW", new KD());
				}

				if(!this.parts.G("DATETIMEPICKER")) {
					// DATETIMEPICKER and its drop-down button start as clones of LISTBOX and
					// COMBOBOX.DROPDOWNBUTTON when those exist, and as empty collections
					// otherwise. Both are added only when DATETIMEPICKER is absent.
					this.parts.F("DATETIMEPICKER", this.parts.G("LISTBOX") ? (KD)this.parts["LISTBOX"].Clone() : new KD());
					this.parts.F("DATETIMEPICKER.DROPDOWNBUTTON", this.parts.G("COMBOBOX.DROPDOWNBUTTON") ? (KD)this.parts["COMBOBOX.DROPDOWNBUTTON"].Clone() : new KD());
				}

				//Take care of header/tab item control values.

				if(!this.parts.G("HEADER")) {
					// HEADER and TAB must exist before MoveProperties runs, since it writes into
					// them.
					this.parts.F("HEADER", new KD());
				}

				if(!this.parts.G("TAB")) {
					this.parts.F("TAB", new KD());
				}

				// Text and margin keys that MoveProperties shifts from the item parts to their
				// parent parts.
				string[] sharedProperties = new string[] {

					"FONT",
					"TEXTCOLOR",
					"TEXTSHADOWCOLOR",
					"TEXTSHADOWOFFSET",
					"TEXTSHADOWTYPE",
					"CONTENTMARGINS"

				};

				// Any exception raised while moving the shared keys is swallowed, so a load that
				// reaches this point still completes.
				try {
					if(this.parts.G("HEADER.HEADERITEM")) {
						MoveProperties(this.parts["HEADER.HEADERITEM"], this.parts["HEADER"], sharedProperties);
					}

					if(this.parts.G("TAB.TOPTABITEM")) {
						MoveProperties(this.parts["TAB.TOPTABITEM"], this.parts["TAB"], sharedProperties);
					}
				} catch {
				}

			} finally {
				XTR.Close();
			}
		}

		/// <summary>
		/// Overwrites the file the instance came from and stamps the current format version.
		/// </summary>
		public void R() {
			this.R(this.fileName, IJ.A);
		}

		public void R(string path) {
			this.R(path, IJ.A);
		}

		/// <summary>
		/// fileName, version and info.M are updated before the file is opened, so they change even
		/// if writing then fails. The XmlTextWriter creates or truncates the file at path, and the
		/// finally block flushes and closes it on every path.
		/// </summary>
		public void R(string path, string fileVersion) {
			this.fileName = path;
			this.version = fileVersion;

			this.info.M = path;

			XmlTextWriter XTW = new XmlTextWriter(path, System.Text.Encoding.UTF8);
			XTW.Formatting = System.Xml.Formatting.Indented;
			XTW.Indentation = 2;

			try {
				XTW.WriteStartDocument();
				XTW.WriteComment("TelsaNex Skin File - (C) 2007-2009 Sample Vendor Ltd, All rights Reserved");

				XTW.WriteStartElement("Skin");

				XTW.WriteAttributeString("Name", info.O);
				XTW.WriteAttributeString("Version", fileVersion);
				// Writes the revision field, which stays 0 for instances built from another
				// source.
				XTW.WriteAttributeString("Revision", revision.ToString());
				XTW.WriteAttributeString("SkinVersion", info.T);
				XTW.WriteAttributeString("ColorScheme", info.W);
				XTW.WriteAttributeString("FontSize", info.Z.ToString());

				XTW.WriteAttributeString("Description", info.P);
				XTW.WriteAttributeString("Author", info.Q);
				XTW.WriteAttributeString("URL", info.R);

				// HJ.A writes no RenameMode attribute, which Load reads back as HJ.A.
				if(renameMode == HJ.C) {
					XTW.WriteAttributeString("RenameMode", "Rename");
				} else if(renameMode == HJ.B) {
					XTW.WriteAttributeString("RenameMode", "Renumber");
				}

				string[] keys;

				keys = new string[parts.Count];
				parts.J.CopyTo(keys, 0);

				// GLOBALS and SYSMETRICS, compared without regard to case, are written as elements
				// named by their key. Every other key becomes a Part element with a lowercased
				// Name attribute, so a loaded BUTTON is saved as button and uppercased again on
				// the next load.
				for(int i = 0; i < keys.Length; i++) {
					if(string.Compare(keys[i], "GLOBALS", true) == 0) {
						WriteSection(XTW, keys[i], parts[i]);
					} else if(string.Compare(keys[i], "SYSMETRICS", true) == 0) {
						WriteSection(XTW, keys[i], parts[i]);
					} else {
						WritePart(XTW, keys[i], parts[i]);
					}
				}

				keys = new string[images.Count];
				images.K.CopyTo(keys, 0);

				// Each image is written as an Image element holding its name and a Data child, the
				// layout that ReadImageData expects.
				for(int i = 0; i < keys.Length; i++) {
					WriteImage(XTW, keys[i], images[i]);
				}

				XTW.WriteEndElement();
				XTW.WriteEndDocument();
			} finally {
				if(XTW != null) {
					XTW.Flush();
					XTW.Close();
				}
			}
		}

		/// <summary>
		/// Builds a CO through W for the main part and one for each sub-part name, in the same
		/// order. A null subPartNames throws NullReferenceException.
		/// </summary>
		public OI S(string partName, string[] subPartNames) {
			CO main = W(partName);
			CO[] subStyles = new CO[subPartNames.Length];

			for(int i = 0; i < subPartNames.Length; i++) {
				subStyles[i] = W(subPartNames[i]);
			}

			OI result = new OI(main, subStyles);

			return result;
		}

		/// <summary>
		/// Empty names leave a null slot, so {"BUTTON", "", "EDIT"} yields W("BUTTON"), null and
		/// W("EDIT") at matching indices.
		/// </summary>
		public CO[] T(string[] partNames) {
			CO[] styles = new CO[partNames.Length];

			for(int i = 0; i < partNames.Length; i++) {
				if(partNames[i] != "") {
					styles[i] = W(partNames[i]);
				}
			}

			return styles;
		}

		public OI S(string partName) {
			CO main = W(partName);
			OI result = new OI(main);
			return result;
		}

		/// <summary>
		/// Returns null when the parts indexer yields null for GLOBALS. Otherwise each recognised
		/// key, matched after uppercasing, is passed to SJ.G and the result is stored on a new JH;
		/// unknown keys are ignored.
		/// </summary>
		public JH U() {
			KD globals = parts["GLOBALS"];
			if(globals == null) { return null; }

			JH edges = new JH();

			string name = "";
			string value = "";

			// name is declared outside the loop so the FormatException message can name the
			// property that was being read when a conversion threw.
			try {
				for(int i = 0; i < globals.Count; i++) {
					name = globals.E(i).ToUpperInvariant();
					value = globals[i];

					switch(name) {
						case "EDGELIGHTCOLOR": edges.F = SJ.G(value); break;
						case "EDGEHIGHLIGHTCOLOR": edges.G = SJ.G(value); break;
						case "EDGESHADOWCOLOR": edges.H = SJ.G(value); break;
						case "EDGEDKSHADOWCOLOR": edges.I = SJ.G(value); break;
						case "EDGEFILLCOLOR": edges.J = SJ.G(value); break;
					}
				}
			} catch(Exception e) {
				throw new FormatException(string.Format("Invalid theme property ({0})", name), e.InnerException);
			}

			return edges;
		}

		/// <summary>
		/// Unlike U, always returns a DO; when there is no SYSMETRICS section, nothing is assigned
		/// to it here.
		/// </summary>
		public DO V() {
			DO metrics = new DO();
			KD section = parts["SYSMETRICS"];

			if(section != null) {
				string name = "";
				string value = "";

				try {
					for(int i = 0; i < section.Count; i++) {
						name = section.E(i).ToUpperInvariant();
						value = section[i];

						switch(name) {
							case "CAPTIONFONT": metrics.ED = SJ.P(value); break;
							case "SMALLCAPTIONFONT": metrics.FD = SJ.P(value); break;
							case "MENUFONT": metrics.GD = SJ.P(value); break;
							case "STATUSFONT": metrics.HD = SJ.P(value); break;
							case "MSGBOXFONT": metrics.ID = SJ.P(value); break;
							case "ICONTITLEFONT": metrics.JD = SJ.P(value); break;

							case "CAPTIONBARWIDTH": metrics.LD = SJ.A(value); break;
							case "CAPTIONBARHEIGHT": metrics.MD = SJ.A(value); break;
							case "CAPTIONHEIGHTADJUST": metrics.ND = SJ.A(value); break;
							case "FIXEDFRAMEWIDTH": metrics.OD = SJ.A(value); break;
							case "SIZINGFRAMEWIDTH": metrics.PD = SJ.A(value); break;

							case "SMCAPTIONBARWIDTH": metrics.RD = SJ.A(value); break;
							case "SMCAPTIONBARHEIGHT": metrics.SD = SJ.A(value); break;
							case "SMCAPTIONHEIGHTADJUST": metrics.QD = SJ.A(value); break;

							case "SCROLLBARWIDTH": metrics.VD = SJ.A(value); break;
							case "SCROLLBARHEIGHT": metrics.WD = SJ.A(value); break;

							case "MENUBARWIDTH": metrics.TD = SJ.A(value); break;
							case "MENUBARHEIGHT": metrics.UD = SJ.A(value); break;

							case "FLATMENUS": metrics.KD = SJ.C(value); break;
							case "MINCOLORDEPTH": metrics.YD = SJ.A(value); break;

							case "CSSNAME": metrics.ZD = SJ.D(value); break;
							case "XMLNAME": metrics.AE = SJ.D(value); break;

							case "SCROLLBAR": metrics.BE = SJ.G(value); break;
							case "BACKGROUND": metrics.CE = SJ.G(value); break;

							case "ACTIVECAPTION": metrics.DE = SJ.G(value); break;
							case "INACTIVECAPTION": metrics.EE = SJ.G(value); break;
							case "MENU": metrics.FE = SJ.G(value); break;
							case "WINDOW": metrics.GE = SJ.G(value); break;
							case "WINDOWFRAME": metrics.HE = SJ.G(value); break;
							case "MENUTEXT": metrics.IE = SJ.G(value); break;
							case "WINDOWTEXT": metrics.JE = SJ.G(value); break;
							case "CAPTIONTEXT": metrics.KE = SJ.G(value); break;
							case "ACTIVEBORDER": metrics.LE = SJ.G(value); break;
							case "INACTIVEBORDER": metrics.ME = SJ.G(value); break;
							case "APPWORKSPACE": metrics.NE = SJ.G(value); break;
							case "HIGHLIGHT": metrics.OE = SJ.G(value); break;
							case "HIGHLIGHTTEXT": metrics.PE = SJ.G(value); break;
							case "BTNFACE": metrics.QE = SJ.G(value); break;
							case "BTNSHADOW": metrics.RE = SJ.G(value); break;
							case "GRAYTEXT": metrics.SE = SJ.G(value); break;
							case "BTNTEXT": metrics.TE = SJ.G(value); break;
							case "INACTIVECAPTIONTEXT": metrics.UE = SJ.G(value); break;
							case "BTNHIGHLIGHT": metrics.VE = SJ.G(value); break;
							case "DKSHADOW3D": metrics.WE = SJ.G(value); break;
							case "LIGHT3D": metrics.XE = SJ.G(value); break;
							case "INFOTEXT": metrics.YE = SJ.G(value); break;
							case "INFOBK": metrics.ZE = SJ.G(value); break;
							case "BUTTONALTERNATEFACE": metrics.AF = SJ.G(value); break;
							case "HOTTRACKING": metrics.BF = SJ.G(value); break;
							case "GRADIENTACTIVECAPTION": metrics.CF = SJ.G(value); break;
							case "GRADIENTINACTIVECAPTION": metrics.DF = SJ.G(value); break;
							case "MENUHILIGHT": metrics.EF = SJ.G(value); break;
							case "MENUBAR": metrics.FF = SJ.G(value); break;
							case "FIXEDSINGLE": metrics.HF = SJ.G(value); break;
						}
					}
				} catch(Exception e) {
					throw new FormatException(string.Format("Invalid theme property ({0})", name), e.InnerException);
				}
			}

			return metrics;
		}

		/// <summary>
		/// Returns a CO for any name, even an unknown one. BF is set only when the part has at
		/// least one property, and VE is called on the style in every case.
		/// </summary>
		public CO W(string partName) {
			CO style = new CO(partName);
			KD properties = parts[partName];

			if(properties != null && properties.Count > 0) {

				style.BF = true;

				string name = "";
				string value = "";

				try {
					for(int i = 0; i < properties.Count; i++) {
						name = properties.E(i).ToUpperInvariant();
						value = properties[i];

						switch(name) {
							case "TRANSPARENT": style.CF = SJ.C(value); break;
							case "AUTOSIZE": style.DF = SJ.C(value); break;
							case "BORDERONLY": style.EF = SJ.C(value); break;
							case "COMPOSITED": style.FF = SJ.C(value); break;
							case "BGFILL": style.GF = SJ.C(value); break;
							case "GLYPHTRANSPARENT": style.HF = SJ.C(value); break;
							case "GLYPHONLY": style.IF = SJ.C(value); break;
							case "ALWAYSSHOWSIZINGBAR": style.JF = SJ.C(value); break;
							case "MIRRORIMAGE": style.KF = SJ.C(value); break;
							case "UNIFORMSIZING": style.LF = SJ.C(value); break;
							case "INTEGRALSIZING": style.MF = SJ.C(value); break;
							case "SOURCEGROW": style.NF = SJ.C(value); break;
							case "SOURCESHRINK": style.OF = SJ.C(value); break;
							case "IMAGECOUNT": style.PF = SJ.A(value); break;
							case "ALPHALEVEL": style.QF = SJ.A(value); break;
							case "BORDERSIZE": style.RF = SJ.A(value); break;
							case "ROUNDCORNERWIDTH": style.SF = SJ.A(value); break;
							case "ROUNDCORNERHEIGHT": style.TF = SJ.A(value); break;
							case "GRADIENTRATIO1": style.UF = SJ.A(value); break;
							case "GRADIENTRATIO2": style.VF = SJ.A(value); break;
							case "GRADIENTRATIO3": style.WF = SJ.A(value); break;
							case "GRADIENTRATIO4": style.XF = SJ.A(value); break;
							case "GRADIENTRATIO5": style.YF = SJ.A(value); break;
							case "PROGRESSCHUNKSIZE": style.ZF = SJ.A(value); break;
							case "PROGRESSSPACESIZE": style.AG = SJ.A(value); break;
							case "SATURATION": style.BG = SJ.A(value); break;
							case "TEXTBORDERSIZE": style.CG = SJ.A(value); break;
							case "ALPHATHRESHOLD": style.DG = SJ.A(value); break;
							case "WIDTH": style.EG = SJ.A(value); break;
							case "HEIGHT": style.FG = SJ.A(value); break;
							case "GLYPHINDEX": style.JG = SJ.A(value); break;
							case "TRUESIZESTRETCHMARK": style.KG = SJ.A(value); break;
							case "MINDPI1": style.LG = SJ.A(value); break;
							case "MINDPI2": style.MG = SJ.A(value); break;
							case "MINDPI3": style.NG = SJ.A(value); break;
							case "MINDPI4": style.OG = SJ.A(value); break;
							case "MINDPI5": style.PG = SJ.A(value); break;
							case "FONT": style.RG = SJ.P(value); break;
							case "GLYPHFONT": style.QG = SJ.P(value); break;
							case "IMAGEFILE":
								// When N.I(value) is false, continue moves on to the next
								// property, leaving both the name field and the image field unset
								// for this key.
								if(!N.I(value)) { continue; }
								style.AH = value;
								style.SG = SJ.L(N[value]);
								break;
							case "IMAGEFILE1":
								if(!N.I(value)) { continue; }
								style.BH = value;
								style.TG = SJ.L(N[value]);
								break;
							case "IMAGEFILE2":
								if(!N.I(value)) { continue; }
								style.CH = value;
								style.UG = SJ.L(N[value]);
								break;
							case "IMAGEFILE3":
								if(!N.I(value)) { continue; }
								style.DH = value;
								style.VG = SJ.L(N[value]);
								break;
							case "IMAGEFILE4":
								if(!N.I(value)) { continue; }
								style.EH = value;
								style.WG = SJ.L(N[value]);
								break;
							case "IMAGEFILE5":
								if(!N.I(value)) { continue; }
								style.FH = value;
								style.XG = SJ.L(N[value]);
								break;
							case "STOCKIMAGEFILE":
								if(!N.I(value)) { continue; }
								style.HH = value;
								style.YG = SJ.L(N[value]);
								break;
							case "GLYPHIMAGEFILE":
								if(!N.I(value)) { continue; }
								style.GH = value;
								style.ZG = SJ.L(N[value]);
								break;
							case "TEXT": style.IH = SJ.D(value); break;
							case "OFFSET": style.JH = SJ.F(value); break;
							case "BUTTONOFFSET": style.KH = SJ.F(value); break;
							case "TEXTSHADOWOFFSET": style.LH = SJ.F(value); break;
							case "MINSIZE": style.MH = SJ.E(value); break;
							case "MINSIZE1": style.NH = SJ.E(value); break;
							case "MINSIZE2": style.OH = SJ.E(value); break;
							case "MINSIZE3": style.PH = SJ.E(value); break;
							case "MINSIZE4": style.QH = SJ.E(value); break;
							case "MINSIZE5": style.RH = SJ.E(value); break;
							case "NORMALSIZE": style.SH = SJ.E(value); break;
							case "SIZINGMARGINS": style.TH = SJ.I(value); break;
							case "CONTENTMARGINS": style.UH = SJ.I(value); break;
							case "CAPTIONMARGINS": style.VH = SJ.I(value); break;
							case "COLOR": style.WH = SJ.G(value); break;
							case "BORDERCOLOR": style.XH = SJ.G(value); break;
							case "FILLCOLOR": style.YH = SJ.G(value); break;
							case "TEXTCOLOR": style.ZH = SJ.G(value); break;
							case "BACKCOLOR": style.BI = SJ.G(value); break;
							case "DISABLEDTEXTCOLOR": style.AI = SJ.G(value); break;
							case "DISABLEDBACKCOLOR": style.CI = SJ.G(value); break;
							case "EDGELIGHTCOLOR": style.EI = SJ.G(value); break;
							case "EDGEHIGHLIGHTCOLOR": style.FI = SJ.G(value); break;
							case "EDGESHADOWCOLOR": style.GI = SJ.G(value); break;
							case "EDGEDKSHADOWCOLOR": style.HI = SJ.G(value); break;
							case "EDGEFILLCOLOR": style.II = SJ.G(value); break;
							case "TRANSPARENTCOLOR": style.JI = SJ.G(value); break;
							case "GRADIENTCOLOR1": style.KI = SJ.G(value); break;
							case "GRADIENTCOLOR2": style.LI = SJ.G(value); break;
							case "GRADIENTCOLOR3": style.MI = SJ.G(value); break;
							case "GRADIENTCOLOR4": style.NI = SJ.G(value); break;
							case "GRADIENTCOLOR5": style.OI = SJ.G(value); break;
							case "SHADOWCOLOR": style.PI = SJ.G(value); break;
							case "GLOWCOLOR": style.QI = SJ.G(value); break;
							case "TEXTBORDERCOLOR": style.RI = SJ.G(value); break;
							case "TEXTSHADOWCOLOR": style.SI = SJ.G(value); break;
							case "GLYPHTEXTCOLOR": style.TI = SJ.G(value); break;
							case "GLYPHTRANSPARENTCOLOR": style.UI = SJ.G(value); break;
							case "FILLCOLORHINT": style.VI = SJ.G(value); break;
							case "BORDERCOLORHINT": style.WI = SJ.G(value); break;
							case "ACCENTCOLORHINT": style.XI = SJ.G(value); break;
							case "BGTYPE": style.YI = SJ.R(value); break;
							case "BORDERTYPE": style.ZI = SJ.S(value); break;
							case "FILLTYPE": style.AJ = SJ.T(value); break;
							case "SIZINGTYPE": style.BJ = SJ.U(value); break;
							case "HALIGN": style.CJ = SJ.V(value); break;
							case "CONTENTALIGNMENT": style.DJ = SJ.W(value); break;
							case "VALIGN": style.EJ = SJ.X(value); break;
							case "OFFSETTYPE": style.FJ = SJ.Y(value); break;
							case "ICONEFFECT": style.GJ = SJ.Z(value); break;
							case "TEXTSHADOWTYPE": style.HJ = SJ.AB(value); break;
							case "IMAGELAYOUT": style.IJ = SJ.BB(value); break;
							case "GLYPHTYPE": style.JJ = SJ.CB(value); break;
							case "IMAGESELECTTYPE": style.KJ = SJ.DB(value); break;
							case "GLYPHFONTSIZINGTYPE": style.LJ = SJ.EB(value); break;
							case "TRUESIZESCALINGTYPE": style.MJ = SJ.FB(value); break;
						}
					}
				} catch(Exception e) {
					throw new FormatException(string.Format("Invalid theme property ({0})", name), e.InnerException);
				}
			}

			style.VE();

			return style;
		}

		/// <summary>
		/// Renames every image that a part property refers to, updating both the reference and the
		/// image set with a naming rule chosen by mode. The case-insensitive table maps each old
		/// name to its new one, so an image shared by several parts is renamed once and every later
		/// reference reuses the result.
		/// </summary>
		public void X(HJ mode) {
			Hashtable renamed = new Hashtable(
				System.Collections.CaseInsensitiveHashCodeProvider.DefaultInvariant,
				StringComparer.OrdinalIgnoreCase
			);

			this.renameMode = mode;

			for(int i = 0; i < parts.Count; i++) {
				// The part name is lowercased because HJ.C builds file names from it.
				string partName = parts.D(i).ToLowerInvariant();
				KD properties = parts[i];

				for(int j = properties.Count - 1; j >= 0; j--) {
					string key = properties.E(j);
					string oldName = properties[j];

					string upperKey = key.ToUpperInvariant();

					switch(upperKey) {
						case "IMAGEFILE":
						case "IMAGEFILE1":
						case "IMAGEFILE2":
						case "IMAGEFILE3":
						case "IMAGEFILE4":
						case "IMAGEFILE5":
						case "STOCKIMAGEFILE":
						case "GLYPHIMAGEFILE":
							string newName;

							newName = (string)renamed[oldName];
							if(newName != null) {
								properties[j] = newName;
								continue;
							}

							if(mode == HJ.B) {
								// Renumbering counts the names already renamed, so the first new
								// image becomes image1.png, the second image2.png, and so on.
								newName = string.Format("image{0}.png", renamed.Count + 1);
							} else if(mode == HJ.C) {
								string suffix;

								suffix = "";
								switch(upperKey) {
									case "IMAGEFILE": suffix = ""; break;
									case "IMAGEFILE1": suffix = "1"; break;
									case "IMAGEFILE2": suffix = "2"; break;
									case "IMAGEFILE3": suffix = "3"; break;
									case "IMAGEFILE4": suffix = "4"; break;
									case "IMAGEFILE5": suffix = "5"; break;
									case "STOCKIMAGEFILE": suffix = ".stock"; break;
									case "GLYPHIMAGEFILE": suffix = ".glyph"; break;
								}

								// For a part name BUTTON.PUSHBUTTON, IMAGEFILE2 becomes
								// button.pushbutton2.png and GLYPHIMAGEFILE becomes
								// button.pushbutton.glyph.png.
								newName = partName + suffix + ".png";
							} else {
								// Any other mode lowercases the old name and turns a trailing
								// _bmp, _gif or _png into .png, so Button_BMP becomes button.png;
								// other names are only lowercased.
								newName = oldName.ToLowerInvariant();

								if(newName.EndsWith("_bmp", StringComparison.OrdinalIgnoreCase)) {
									newName = newName.Replace("_bmp", ".png");
								} else if(newName.EndsWith("_gif", StringComparison.OrdinalIgnoreCase)) {
									newName = newName.Replace("_gif", ".png");
								} else if(newName.EndsWith("_png", StringComparison.OrdinalIgnoreCase)) {
									newName = newName.Replace("_png", ".png");
								}
							}

							// When N.I(oldName) is false and the name was never renamed, the key
							// is passed to properties.G and no new name is given. Otherwise N.H
							// receives the old and new names and the mapping is recorded.
							if(!this.N.I(oldName) && !renamed.Contains(oldName)) {
								properties.G(key);
								continue;
							} else {
								this.N.H(oldName, newName);
								renamed[oldName] = newName;
								properties[j] = newName;
							}
							break;
					}
				}
			}
		}

		/// <summary>
		/// Puts each images[i] value into a case-insensitive table and removes every entry equal to
		/// some property value of any part. Each name left over is then passed to images.G.
		/// </summary>
		private void RemoveUnusedImages() {
			Hashtable unused = new Hashtable(
				System.Collections.CaseInsensitiveHashCodeProvider.DefaultInvariant,
				StringComparer.OrdinalIgnoreCase
			);

			for(int i = 0; i < images.Count; i++) {
				unused[images[i]] = null;
			}

			for(int i = 0; i < parts.Count; i++) {
				KD properties = parts[i];

				for(int j = 0; j < properties.Count; j++) {
					if(unused.Contains(properties[j])) {
						unused.Remove(properties[j]);
					}
				}
			}

			if(unused.Count > 0) {
				string[] names = new string[unused.Count];
				unused.Keys.CopyTo(names, 0);

				for(int i = 0; i < names.Length; i++) {
					this.images.G(names[i]);
				}
			}
		}

		/// <summary>
		/// Copies every attribute into a new KD in document order, under its own name.
		/// </summary>
		private KD ReadAttributes(XmlTextReader reader) {
			KD result = new KD();

			for(int count = reader.AttributeCount, i = 0; i < count; i++) {
				reader.MoveToAttribute(i);
				result.F(reader.Name, reader.Value);
			}

			return result;
		}

		/// <summary>
		/// Starts at index 1 to leave out the first attribute, which Load has already used as the
		/// part name.
		/// </summary>
		private KD ReadPartAttributes(XmlTextReader reader) {
			KD result = new KD();

			for(int count = reader.AttributeCount, i = 1; i < count; i++) {
				reader.MoveToAttribute(i);
				result.F(reader.Name, reader.Value);
			}

			return result;
		}

		/// <summary>
		/// Consumes the Image start tag, then reads the text of the Data element that must come
		/// next and moves past its end tag. An Image with no Data child there makes
		/// ReadElementString throw.
		/// </summary>
		private string ReadImageData(XmlTextReader XTR) {
			XTR.ReadStartElement();
			string data = XTR.ReadElementString("Data");
			return data;
		}

		private void WriteSection(XmlTextWriter XTW, string name, KD properties) {
			XTW.WriteStartElement(name);

			for(int i = 0; i < properties.Count; i++) {
				XTW.WriteAttributeString(properties.E(i), properties[i]);
			}

			XTW.WriteEndElement();
		}

		private void WritePart(XmlTextWriter XTW, string name, KD properties) {
			XTW.WriteStartElement("Part");
			XTW.WriteAttributeString("Name", name.ToLowerInvariant());

			for(int i = 0; i < properties.Count; i++) {
				XTW.WriteAttributeString(properties.E(i), properties[i]);
			}

			XTW.WriteEndElement();
		}

		private void WriteImage(XmlTextWriter XTW, string name, string data) {
			XTW.WriteStartElement("Image");

			XTW.WriteAttributeString("Name", name);
			XTW.WriteElementString("Data", data);

			XTW.WriteEndElement();
		}

		/// <summary>
		/// For each listed key that source.H reports, copies the value to target under the same key
		/// and then calls source.G with it. For example, a FONT on HEADER.HEADERITEM ends up on
		/// HEADER.
		/// </summary>
		private void MoveProperties(KD source, KD target, string[] keys) {
			string key = null;

			for(int i = 0; i < keys.Length; i++) {
				key = keys[i];

				if(source.H(key)) {
					target[key] = source[key];
					source.G(key);
				}
			}
		}

		internal HJ GB {
			get { return renameMode; }
		}

		internal int HB {
			get { return revision; }
		}

		public string IB {
			get { return fileName; }
		}
	}
}
