/*
 * Builds skin data from a skin package. A SkinPackage is made from a SkinInfo: Load takes a handle
 * from the info's path and turns the package name into a content path, then reads the section
 * names found there. It fills a SectionMap with one SkinSection of key/value pairs per accepted
 * name, and stores the bitmaps those sections name in a ResourceCache in encoded form.
 * ReadSkinInfos reads a listing resource line by line and builds SkinInfo objects from it.
 * EmbeddedAssemblies registers an AssemblyResolve handler that loads assemblies from manifest
 * resources, keeps one result per requested name, and writes the bytes to disk to load them when
 * loading from memory fails.
 */
#region "Import"

using System;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;
using System.Resources;
using System.Reflection;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;

using Microsoft.Win32;
using System.Security.Permissions;

#endregion

#region "Attribute"

namespace SkinLoading {
    using System;
    using System.Collections;
    /// <summary>
    /// Informational assembly attribute
    /// </summary>
    public class AssemblyInfoAttribute : Attribute {
        /// <summary>
        /// Initialize a new attribute
        /// </summary>
        /// <param name="str">An attibute string</param>
        public AssemblyInfoAttribute (System.String str) {}
    }
}

#endregion

namespace SkinLoading {
    #region "Parser"

    /// <summary>
    /// A native file parser
    /// </summary>
    /// <remarks>This class deal with the skin data in a skin file</remarks>
    internal sealed class SkinPackage : global::A.A, IDisposable {
        #region "Variable"
        
        #region "Variable"

        private const string FormatVersion = "1.0.0";
        private const int BufferSize = 32767;

        /// <summary>
        /// Section tables keyed by the converted section name. Load fills this map, and Release
        /// sets it to null.
        /// </summary>
        private SectionMap sections;
        /// <summary>
        /// Encoded bitmaps keyed by the rewritten image value. ReadSection checks this cache first,
        /// so a bitmap named by several sections is loaded only once per package.
        /// </summary>
        private ResourceCache resources;
        /// <summary>
        /// The SkinInfo given to the constructor. SkinName and the interface members read through
        /// it, so once Release has set it to null SkinName throws NullReferenceException.
        /// </summary>
        private SkinInfo info;
        private bool disposed;
        /// <summary>
        /// Handle taken in Load from info.M. ExtractPackage and LoadBitmap use it, and they only
        /// run while Load is running. Load's finally block hands it back to XM.A.
        /// </summary>
        private IntPtr module;

        #endregion

        #region "Attribute"

        /// <summary>
        /// Skin name
        /// </summary>
        public string SkinName { 
            get { 
                return XO.A (info.M);
            } 
        }

        /// <summary>
        /// Package kind
        /// </summary>
        public string Kind { get { return NO.A (1); } }

        /// <summary>
        /// Skin container
        /// </summary>
        public SkinInfo Info { get { return info; } }

        /// <summary>
        /// Component list
        /// </summary>
        public SectionMap Sections { get { return sections; } }

        /// <summary>
        /// Bitmap list
        /// </summary>
        public ResourceCache Resources { get { return resources; } }

        // The skin source (A) that the skin reader (IJ) copies from.
        string global::A.A.K => Kind;
        /// <summary>
        /// These explicit members send the interface's L, M and N to the same objects the public
        /// properties return, so readers going through global::A.A see the same objects.
        /// </summary>
        NI global::A.A.L => Info;
        JD global::A.A.M => Sections;
        LD global::A.A.N => Resources;

        #endregion

        #endregion

        /// <summary>
        /// Keeps callers from making a package without a SkinInfo, because Load needs info.M and
        /// info.N.
        /// </summary>
        private SkinPackage () {}

        /// <summary>
        /// Intialize a new object
        /// </summary>
        /// <param name="skinInfo">Skin container</param>
        public SkinPackage (SkinInfo skinInfo) {
            // The fields are set before Load runs because Load writes into sections and resources.
            // An exception from Load leaves the constructor, so no half-loaded object reaches the
            // caller.
            this.info = skinInfo;
            this.sections = new SectionMap ();
            this.resources = new ResourceCache ();

            Load (skinInfo);
        }

        #region "Method"

        public void Dispose () {
            this.Release (true);
            GC.SuppressFinalize (this);
        }

        internal void Release (bool disposing) {
            // Only the first call with disposing true does any work. Later calls, and any call
            // with false, do nothing.
            if (disposing && !this.disposed) {
                    if (this.resources != null)
                        this.resources.J ();
                    if (this.sections != null)
                        this.sections.I ();

                    // After release, Info, Sections and Resources return null.
                    this.resources = null;
                    this.sections = null;
                    this.info = null;
                    this.disposed = true;
            }
        }

        /// <summary>
        /// The using block disposes target when this method returns. From then on the package's
        /// Info, Sections and Resources are null, and the SkinHandle only keeps what its
        /// constructor took. Open returns a package that is not disposed, and the caller must
        /// dispose it.
        /// </summary>
        public static SkinHandle Create (SkinInfo skinInfo) {
            using (var target = new SkinPackage (skinInfo)) {
                return (new SkinHandle (target));
            }
        }

        public static SkinPackage Open (SkinInfo skinInfo) {
            return (new SkinPackage (skinInfo));
        }

        #endregion

        #region "Poring function"

        private void Load (SkinInfo target) {
            // The path check comes before any handle is taken, so a rejected path never reaches
            // the finally below.
            if (KP.A (target.M) == false) throw IP.A (JP.A (NO.A (12), target.M));

            var szContent = default (string);

            // The handle is checked outside the try: if it equals IntPtr.Zero the method throws
            // here, and the finally that releases module never runs.
            module = XM.A (target.M, IntPtr.Zero, 2u);
            if (HP.A (module, IntPtr.Zero)) throw FP.A (GP.A (), NO.A (93));
            
            try {
                // ExtractPackage returns the path that every ReadSectionNames and ReadSection call
                // below reads from. Once it is set, the finally also passes it to BP.A.
                szContent = ExtractPackage (target.N);
                // ReadSectionNames returns null when nothing is read. The loop would then throw
                // NullReferenceException, but the finally still runs.
                var splitMeta = ReadSectionNames (szContent);
                for (var i = 0; i < splitMeta.Length; i++) {
                    // The converted name becomes the map key, while ReadSection gets the raw name
                    // splitMeta[i], because the raw text is what is looked up in the content.
                    var strSection = EP.A (splitMeta[i]);
                    // The first two names are stored with no further test. Every other name is
                    // compared case-insensitively against a fixed list, and any name not on the
                    // list leaves kd null and is skipped.
                    if (DP.A (strSection, NO.A(172))) {
                        sections.F (strSection, ReadSection (szContent, splitMeta[i]));
                    } else if (DP.A (strSection, NO.A(187))) {
                        sections.F (strSection, ReadSection (szContent, splitMeta[i]));
                    } else {
                        SkinSection kd = default (SkinSection);
                        if (CP.A (strSection, NO.A(208), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(221), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(238), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(247), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(262), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(281), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(290), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(305), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(318), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(335), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(352), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(365), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(382), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(389), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(406), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);
                        else if (CP.A (strSection, NO.A(421), StringComparison.OrdinalIgnoreCase))
                            kd = ReadSection (szContent, splitMeta[i]);

                        // ReadSection never returns null, so every matched name adds an entry,
                        // even one with no keys.
                        if (kd != null) sections.F (strSection, kd);
                    }
                }
            } finally {
                // Cleanup runs on success and on any exception: first the content path, then the
                // module handle.
                if (szContent != null) BP.A (szContent);
                var closed = XM.A (module);
            }
        }

        public static SkinInfo[] ReadSkinInfos (string path) {
            // Collects one SkinInfo per accepted image line, in file order. The method's last line
            // turns it into a SkinInfo array.
            var strSections = DQ.A ();
            IntPtr hSkin = IntPtr.Zero;
            try {
                // The handle is released in the finally only when it is not IntPtr.Zero. A zero
                // handle throws before any reading starts.
                hSkin = XM.A (path, IntPtr.Zero, 2u);
                if (HP.A (hSkin, IntPtr.Zero)) {
                    throw FP.A (GP.A (), NO.A (434));
                }
                // The listing is found by two fixed names. NO.A(526) is the same second argument
                // used later for image and package lookups.
                var hList = XM.A (hSkin, NO.A (505), NO.A (526));
                if (HP.A (hList, IntPtr.Zero)) throw CQ.A (NO.A (543));
                var btRaw = ReadResource (hSkin, hList);

                using (var ms = BQ.A (btRaw)) {
                    using (var reader = ZP.A (ms, AQ.A ())) {
                        // strParser is worked out again for each line, so a line that matches no
                        // prefix falls to None and changes nothing.
                        var strParser = SectionKind.None;
                        var skinInfo = default (SkinInfo);
                        // These start values stay in use until a matching line replaces them. The
                        // Group test depends on strGroup still holding its start value, so only
                        // the first group line is taken.
                        var strGroup = NO.A (584);
                        var strPackage = NO.A (593);
                        var strPublisher = "";
                        var strLine = "";
                        var strStem = "";
                        var strFoundry = "";
                        // Reading stops when OP.A returns null.
                        while ((strLine = OP.A (reader)) != null) {
                            if (DP.A (strGroup, NO.A (584)) && CP.A (strLine, NO.A (610), StringComparison.OrdinalIgnoreCase))
                                strParser = SectionKind.Group;
                            else if (CP.A (strLine, NO.A (633), StringComparison.OrdinalIgnoreCase))
                                strParser = SectionKind.Title;
                            else if (CP.A (strLine, NO.A (646), StringComparison.OrdinalIgnoreCase))
                                strParser = SectionKind.Description;
                            else if (CP.A (strLine, NO.A (653), StringComparison.OrdinalIgnoreCase))
                                strParser = SectionKind.Copyright;
                            else if (CP.A (strLine, NO.A (676), StringComparison.OrdinalIgnoreCase))
                                strParser = SectionKind.Version;
                            else if (CP.A (strLine, NO.A (691), StringComparison.OrdinalIgnoreCase))
                                strParser = SectionKind.Image;
                            else if (CP.A (strLine, NO.A (704), StringComparison.OrdinalIgnoreCase))
                                strParser = SectionKind.Margin;
                            else if (CP.A (strLine, NO.A (729), StringComparison.OrdinalIgnoreCase)) 
                                strParser = SectionKind.Font;
                            else 
                                strParser = SectionKind.None;

                            switch (strParser) {
                                // The value is the trimmed text after the first '='. Example:
                                // "Title = Blue" gives "Blue". With no '=', IndexOf gives -1 and
                                // the whole trimmed line is kept.
                                case SectionKind.Group : strGroup = strLine.Substring (strLine.IndexOf ("=") + 1).Trim (); break;
                                case SectionKind.Title : strPackage = strLine.Substring (strLine.IndexOf ("=") + 1).Trim (); break;
                                case SectionKind.Description : strPublisher = strLine.Substring (strLine.IndexOf ("=") + 1).Trim (); break;
                                case SectionKind.Version : strFoundry = strLine.Substring (strLine.IndexOf ("=") + 1).Trim (); break;
                                case SectionKind.Copyright : strStem = strLine.Substring (strLine.IndexOf ("=") + 1).Trim (); break;
                                case SectionKind.Image : {
                                        // Drops the first six characters and the last one. A
                                        // 20-character line gives the 13 characters at index 6 to
                                        // 18. A line shorter than 7 characters throws
                                        // ArgumentOutOfRangeException.
                                        var szBuffer = EP.A (strLine.Substring (6, strLine.Length - 7)) + NO.A (740);
                                        if (XM.A (hSkin, szBuffer, NO.A (526)) != IntPtr.Zero) {
                                            skinInfo = new SkinInfo (path) { 
                                                O = UP.A (strGroup), 
                                                P = UP.A (strStem), 
                                                Q = UP.A (strPackage), 
                                                R = UP.A (strPublisher) 
                                            };

                                            // T keeps its default unless a non-empty version value
                                            // has been read.
                                            if (strFoundry != "")
                                                skinInfo.T = UP.A (strFoundry);

                                            // N keeps the lookup name. Load later passes it to
                                            // ExtractPackage to find the package data.
                                            skinInfo.N = UP.A (szBuffer);
                                            TP.A (strSections, skinInfo);
                                        } else skinInfo = null;
                                        break;
                                    }
                                case SectionKind.Margin : {
                                        // Margin and Font lines change the SkinInfo most recently
                                        // made. It is already in strSections, so the change shows
                                        // in the returned array.
                                        if (skinInfo != null) skinInfo.W = strLine.Substring (strLine.IndexOf ("=") + 1).Trim (); 
                                        break;
                                    }
                                case SectionKind.Font: {
                                        // The text after '=' is turned into a FontSize. If that
                                        // fails, the exception leaves the method after the finally
                                        // releases hSkin.
                                        if (skinInfo != null) skinInfo.Z = (TelsaNex.VisualStyles.FontSize)PP.A (MP.A (typeof (TelsaNex.VisualStyles.FontSize).TypeHandle), strLine.Substring (strLine.IndexOf ("=") + 1).Trim (), true);
                                        break;
                                    }
                            }
                        }
                    }
                }
            } finally {
                if (hSkin != IntPtr.Zero) { var closed = XM.A (hSkin); }
            }
            return ((SkinInfo[])(LP.A (strSections, MP.A (typeof (SkinInfo).TypeHandle))));
        }

        private string ExtractPackage (string strPackage) {
            // The package name is looked up under the same fixed second argument as the listing. A
            // zero result throws.
            var szGUID = XM.A (module, strPackage, NO.A (526));
            if (HP.A (szGUID, IntPtr.Zero)) throw FP.A (GP.A (), NO.A (749));

            var btRaw = ReadResource (module, szGUID);
            // The cache path is built from the cache directory, the package name and a fixed
            // suffix. The read bytes are written to a stream on that path before the path is
            // returned, and Load then reads sections from it.
            var szCache = HQ.A (GetCacheDirectory (), strPackage, NO.A (824));
            using (var fs = GQ.A (szCache)) {
                FQ.A (fs, btRaw, 0, btRaw.Length);
                EQ.A (fs);
            }
            return (szCache);
        }

        private SkinSection ReadSection (string szStream, string szSecGUID) {
            var target = new SkinSection ();
            // A null result, meaning nothing was read, gives an empty SkinSection.
            var lines = ReadSectionKeys (szStream, szSecGUID);
            if (lines != null) {
                var pair = default (string[]);
                // Stops one entry short, so the last split element is never parsed.
                for (var n = 0; n < lines.Length - 1; n++) {
                    var line = lines[n];
                    // Each entry must contain '=': pair[1] is read straight away, so an entry
                    // without it throws IndexOutOfRangeException.
                    pair = QQ.A (line, new char[] { '=' });
                    var key = QP.A (pair[0]);
                    var value = QP.A (pair[1]);
                    var semicolon = SP.A (value, ';');
                    // When SP.A gives an index of 0 or more, only the part of value before that
                    // index is kept.
                    if (semicolon >= 0) value = XP.A (value, 0, semicolon);
                    var lowerKey = EP.A (key);
                    if (lowerKey != null && IsImageKey (lowerKey)) {
                        // For image keys, value goes through MQ.A with the pairs '\\'→'_' and
                        // '.'→'_'. The result is both the cache key and the name LoadBitmap looks
                        // up, and the section also stores this rewritten value instead of the
                        // original.
                        value = MQ.A (value, '\\', '_'); value = MQ.A (value, '.', '_');
                        if (resources.I (value) == false) {
                            using (var bitmap = LoadBitmap (value)) {
                                using (var ms = LQ.A ()) {
                                    // Each new bitmap is saved into a memory stream and stored in
                                    // encoded form. The bitmap and the stream are disposed right
                                    // after it is cached.
                                    JQ.A (bitmap, ms, KQ.A ());
                                    var encoded = SJ.K (IQ.A (ms));
                                    this.resources.F (value, encoded);
                                }
                            }
                        }
                    }
                    // The key is stored as read, not in the converted form used for the image
                    // test.
                    target[key] = value;
                }
            }
            return (target);
        }

        private static bool IsImageKey (string key) {
            // Compares the converted key with eight fixed strings using ordinal string equality.
            return key == NO.A (833)
                || key == NO.A (852)
                || key == NO.A (873)
                || key == NO.A (894)
                || key == NO.A (915)
                || key == NO.A (936)
                || key == NO.A (957)
                || key == NO.A (986);
        }

        private string[] ReadSectionKeys (string szStream, string szSecGUID) {
            // The buffer is a fixed 32767 characters. A result of 0, or exactly 32765, counts as
            // no data and gives null.
            var szBuffer = new char[32767];
            var length = XM.A (szSecGUID, szBuffer, 32767u, szStream);
            if (length == 32765 || length == 0) return (null);
            var text = RQ.A (szBuffer, 0, length);
            // The first length characters are split at '\0' into one entry per key/value pair.
            return (QQ.A (text, new char[] { '\0' }));
        }

        private string[] ReadSectionNames (string szStream) {
            var szBuffer = new char[32767];
            // Same buffer rule as ReadSectionKeys, but with no section name, so the entries are
            // section names.
            var length = XM.A (szBuffer, 32767u, szStream);
            if (length == 32765 || length == 0) return (null);

            var text = RQ.A (szBuffer, 0, length);
            return (QQ.A (text, new char[] { '\0' }));
        }

        private Bitmap LoadBitmap (string szRemapKey) {
            Bitmap bitmap = null;
            var hBitmap = XM.B (module, szRemapKey, 0u, 0, 0, 0x2000);
            // A zero handle throws, with a message built from the key and GP.A().
            if (HP.A (hBitmap, IntPtr.Zero)) throw CQ.A (WQ.A (NO.A (1015), szRemapKey, GP.A ()));

            try {
                var bm = default (XM.VM);
                // Fills bm with the size, bit depth and pixel pointer that are read below.
                var result = XM.A (hBitmap, VQ.A (MP.A (typeof (XM.VM).TypeHandle)), ref bm);

                // Images that are not 32-bit go through UQ.A. 32-bit images are wrapped over the
                // pixel pointer with a stride of width × 4 (100 pixels wide gives 400 bytes) as
                // premultiplied ARGB.
                if (bm.po != 32) {
                    bitmap = UQ.A (hBitmap);
                } else {
                    using (var wrapped = TQ.A (bm.B, bm.C, bm.B * 4, PixelFormat.Format32bppPArgb, bm.pp)) {
                        // new Bitmap(Image) makes its own copy. The copy is needed because the
                        // wrapper points into memory that XM.C frees in the finally.
                        bitmap = new Bitmap (wrapped);
                    }
                    // Rotate180FlipX is the same as a vertical flip, so the rows of the copied
                    // image are reversed top to bottom.
                    SQ.A (bitmap, RotateFlipType.Rotate180FlipX);
                }
            }
            finally { var deleted = XM.C (hBitmap); }
            return (bitmap);
        }
        #endregion

        #region "Serializer"
        private static byte[] ReadResource (IntPtr hSkin, IntPtr szReference) {
            // The returned handle is released in the finally, even when a later step throws.
            IntPtr file = XM.zv (hSkin, szReference);
            if (HP.A (file, IntPtr.Zero)) throw FP.A (GP.A (), NO.A (1112));

            try {
                var fileSize = XM.A (hSkin, szReference);
                var fData = XM.B (file);
                if (HP.A (fData, IntPtr.Zero)) throw FP.A (GP.A (), NO.A (1195));

                // The array size is the size reported for the resource, and exactly that many
                // bytes are copied from fData.
                var bytes = new byte[fileSize];
                var handle = ZQ.A (bytes, System.Runtime.InteropServices.GCHandleType.Pinned);

                YQ.A (fData, bytes, 0, fileSize);
                XQ.A (ref handle);
                return bytes;
            }
            finally { var released = XM.zw (file); }
        }

        #endregion

        #region "File Path"

        private string GetCacheDirectory () {
            // Any exception from BR.A is swallowed. An empty or unset result then falls back to
            // AR.A, so the method always returns one of the two results.
            var result = "";
            try { result = BR.A (); }
            catch { }
            finally {
                if (DP.A (result, "")) {
                    result = AR.A ();
                }
            }
            return (result);
        }
        #endregion

        #region "Bytecode"

        /// <summary>
        /// Line kinds used by ReadSkinInfos. None means the line did not match any known prefix.
        /// </summary>
        internal enum SectionKind {
            None = 0,
            Group = 1,
            Title = 2,
            Description = 3,
            Copyright = 4,
            Version = 5,
            Image = 6,
            Margin = 7,
            Font = 8,
        }
        #endregion
    }

    #endregion
}

namespace SkinLoading {
    using System;
    using System.IO;
    using System.Reflection;
    using System.Collections;

    /// <summary>
    /// Assembly resolver
    /// </summary>
    internal class EmbeddedAssemblies {
        public EmbeddedAssemblies () {}

        /// <summary>
        /// Maps each requested assembly name to the Assembly already loaded for it, so a second
        /// request returns the same object.
        /// </summary>
        private static readonly Hashtable loaded = Hashtable.Synchronized (new Hashtable ());
        /// <summary>
        /// Maps assembly names to manifest resource names. Initialize fills it, and ResolveAssembly
        /// reads it.
        /// </summary>
        private static readonly Hashtable archives = Hashtable.Synchronized (new Hashtable ());

        static internal void Initialize () {
            var szParser = "";
            var chrParser = szParser.ToCharArray ();
            // Each character is bit-complemented before the text is split.
            for (var i=0;i<chrParser.Length;i++) chrParser[i]=(char)(~(chrParser[i]));
            szParser = new String (chrParser);

            // The split entries come in pairs: even index is a name, odd index is either the
            // marker NO.A(4450) or a resource name. An odd count throws IndexOutOfRangeException
            // at szCache[j + 1].
            var szCache = szParser.Split (new string[] { NO.A (4445) }, StringSplitOptions.RemoveEmptyEntries);
            if (szCache != null && szCache.Length >= 0) {
                for(var j=0;j<szCache.Length;j+=2) {
                    // For a marker pair, the resource named szCache[j] is written to target, but
                    // only when KP.A(target) is false. Exceptions are swallowed, so one failed
                    // entry does not stop the others.
                    if (szCache[j + 1] == NO.A (4450)) {
                        try {
                            var assembly = GR.A ();
                            var target = XV.A (YV.A (ZV.A (assembly)), szCache[j]);
                            if (KP.A (target) == false) {
                                foreach (string name in WV.A (assembly)) {
                                    if (DP.A (name, szCache[j])) {
                                        var stream = FR.A (assembly, name);

                                        var bytes = MO.A (stream);
                                        using (var fs = VV.A (target, FileMode.Create, FileAccess.Write)) {
                                            FQ.A (fs, bytes, 0, bytes.Length);
                                        }

                                        UV.A (stream);
                                    }
                                }
                            }
                        } catch { }
                    } else TV.A (archives, szCache[j], szCache[j + 1]);
                }
            }
            // The handler is attached last, after archives is filled, so no resolve request can
            // see a partly filled map.
            SV.A ().AssemblyResolve += new ResolveEventHandler (ResolveAssembly);
        }

        static string WriteAssemblyFile (byte[] bin, string path, string szAssembly, string szExt) {
            // Files go in a subfolder named path under BR.A(), and the file name is szAssembly
            // plus szExt.
            path = XV.A (BR.A (), path);
            var szSatellite = XV.A (path, szAssembly + szExt);
            // An existing file is left as it is and its path returned, so a second write of the
            // same name writes nothing.
            if (KP.A (szSatellite) == false) {
                var di = EW.A (path);

                var fs = VV.A (szSatellite, FileMode.Create, FileAccess.Write);
                FQ.A (fs, bin, 0, bin.Length);
                UV.A (fs);
            }
            return szSatellite;
        }

        static Assembly ResolveAssembly (object sender, ResolveEventArgs e) {
            // The whole lookup, load and cache sequence runs under one lock, so two threads asking
            // for the same name load it once.
            lock (loaded) {
                var cnt = default (Assembly);
                var szAssemblyName = IW.A(e);
                var szArchive = new string (string.Empty.ToCharArray());
                foreach (string szRelyName in (archives.Keys)) {
                    // The match is on the exact, full requested name.
                    if (szRelyName == szAssemblyName) {
                        cnt = loaded[szRelyName] as Assembly;
                        if (cnt != null) return (cnt);
                        szArchive = archives[szRelyName] as string;
                        break;
                    }
                }
                // A name with no resource entry returns null, and the runtime goes on treating it
                // as unresolved.
                if (YP.A (szArchive) == 0) return (null);
                var executing = GR.A ();
                foreach (string name in WV.A (executing)) {
                    if (name == szArchive) {
                        var stream = FR.A (executing, name);
                        var raw = MO.A (stream);

                        byte[] symbols = null;
                        try {
                            // szArchive is replaced by the symbol resource name. Any disk fallback
                            // below uses that new value as the folder name.
                            szArchive = WP.A (szArchive, NO.A (4453));
                            foreach (string symbolName in WV.A (executing)) {
                                if (symbolName == szArchive) {
                                    var symbolStream = FR.A (executing, symbolName);
                                    symbols = MO.A (symbolStream);
                                }
                            }
                        } catch (Exception) {
                        }

                        var blRetry = false;
                        try {
                            if (symbols == null) {
                                cnt = GW.A (raw);
                            } else {
                                // When symbol bytes exist, the load with symbols is tried first,
                                // and any failure falls back to loading the raw bytes alone.
                                try { cnt = HW.A (raw, symbols); } catch (Exception) { cnt = GW.A (raw); }
                            }
                        } catch (FileLoadException) {
                            // Only FileLoadException and BadImageFormatException trigger the disk
                            // fallback. Any other exception leaves the handler and nothing is
                            // cached.
                            blRetry = true;
                        } catch (BadImageFormatException) {
                            blRetry = true;
                        }

                        if (blRetry) {
                            var szAssemblyFileName = ShortName (szAssemblyName);
                            // The raw bytes, plus the symbols when present, are written under the
                            // short name, and the assembly is then loaded from that file.
                            var szCache = WriteAssemblyFile (raw, szArchive, szAssemblyFileName, NO.A (4456));

                            if (symbols != null) {
                                WriteAssemblyFile (symbols, szArchive, szAssemblyFileName, NO.A (4465));
                            }
                            cnt = FW.A (szCache);                            
                        }
                        // The result is cached under the full requested name, so later requests
                        // return it from the check above.
                        TV.A (loaded, szAssemblyName, cnt);
                        return (cnt);
                    }
                }
                return (null);
            }
        }

        static string ShortName (string strToken) {
            // Keeps the text before the first comma, so "Lib, Culture=neutral" gives "Lib". A name
            // with no comma is returned unchanged.
            var dex = strToken.IndexOf (',');
            if (dex >= 0) strToken = strToken.Substring (0, dex);
            return (strToken);
        }
    }
}
