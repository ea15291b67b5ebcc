/*
 * Holds one license key string, set through the constructor or SavedKey, and can build an instance
 * from the first entry of a .resources stream embedded in the assembly that calls FromResource.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Resources;

namespace TelsaNex.AquaSkin.Licensing
{
    [Serializable]
    public sealed class AquaSkinLicense
    {
        /// <summary>
        /// _savedKey is the only state and is what serialization stores, since the class is marked
        /// Serializable.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        internal string _savedKey;

        [DebuggerHidden]
        public AquaSkinLicense()
        {
        }

        [DebuggerHidden]
        public AquaSkinLicense(string name)
        {
            _savedKey = name;
        }

        [DebuggerHidden]
        public string SavedKey
        {
            get
            {
                return _savedKey;
            }
            set
            {
                _savedKey = value;
            }
        }

        /// <summary>
        /// Returns null instead of throwing: when the named manifest resource is absent, when the
        /// first entry's value is not a string, or when any exception occurs, since the empty catch
        /// swallows them all. Only the first entry is read.
        /// </summary>
        [DebuggerHidden]
        public static AquaSkinLicense FromResource(IComponent component, string name)
        {
            AquaSkinLicense license = null;
            try
            {
                // GetCallingAssembly resolves to the assembly of the method that called
                // FromResource, so the resource must be embedded there.
                using (Stream stream = Assembly.GetCallingAssembly().GetManifestResourceStream(name))
                {
                    if (stream != null)
                    {
                        using (ResourceReader reader = new ResourceReader(stream))
                        {
                            IDictionaryEnumerator enumerator = reader.GetEnumerator();
                            enumerator.MoveNext();
                            if (enumerator.Value is string)
                            {
                                license = new AquaSkinLicense((string)enumerator.Value);
                            }
                        }
                    }
                }
            }
            catch
            {
            }
            return license;
        }
    }
}
