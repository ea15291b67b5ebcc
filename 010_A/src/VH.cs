/*
 * Reads the Windows platform ID and version numbers once, in the static constructor, and exposes
 * them as static flags for single releases and ranges. Theme and composition state are read at the
 * same time. Both are refreshed whenever SystemEvents raises UserPreferenceChanging, but only on
 * NT 5.1 and later, and composition only when the major version is 6. Z and AB report whether
 * pointers are 4 bytes or larger in the running process.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;

namespace A
{
    internal sealed class VH
    {
        //////////////////////////////////////////////////////////////////////
        //
        // Private variables.
        //
        //////////////////////////////////////////////////////////////////////

        private const int PlatformWin32s = 0;       // Win32s
        private const int PlatformWindows = 1;      // Win95, Win98 or WinME
        private const int PlatformNT = 2;           // WinNT, Win2k, WinXP or later

        /// <summary>
        /// These three are copied from the version structure in the static constructor, and nothing
        /// in this class changes them afterwards.
        /// </summary>
        private static int platformId;
        private static int majorVersion;
        private static int minorVersion;
        /// <summary>
        /// This and compositionEnabled stay false on any platform that fails the version tests
        /// below.
        /// </summary>
        private static bool themeActive;
        private static bool compositionEnabled;

        static VH()
        {
            CD.HC versionInfo;
            versionInfo = new CD.HC();
            // The structure's A field gets its marshaled size before CD.A fills the rest.
            versionInfo.A = Marshal.SizeOf(typeof(CD.HC));
            CD.A(ref versionInfo);
            // The handler reruns the theme and composition checks below, using the version fields
            // stored here.
            SystemEvents.UserPreferenceChanging += new UserPreferenceChangingEventHandler(OnUserPreferenceChanging);
            platformId = versionInfo.E;
            majorVersion = versionInfo.B;
            minorVersion = versionInfo.C;

            if (platformId == 2)
            {
                // Matches NT 5.1, 5.2 and any later major version; NT 5.0 and the Windows 9x
                // platform keep both flags false.
                if (majorVersion > 5 ||
                    (majorVersion == 5 && minorVersion >= 1))
                {
                    themeActive = CD.P();

                    if (majorVersion == 6 && minorVersion >= 0)
                    {
                        CD.A(out compositionEnabled);
                    }
                }
            }
        }

        /// <summary>
        /// Without this refresh, X and Y would keep the values read at startup after the user
        /// changes preferences.
        /// </summary>
        private static void OnUserPreferenceChanging( object sender, UserPreferenceChangingEventArgs e)
        {
            if (platformId == 2)
            {
                if (majorVersion > 5 ||
                    (majorVersion == 5 && minorVersion >= 1))
                {
                    themeActive = CD.P();

                    if (majorVersion == 6 && minorVersion >= 0)
                    {
                        CD.A(out compositionEnabled);
                    }
                }
            }
        }

        //////////////////////////////////////////////////////////////////////
        //
        // Static public properties.
        //
        //////////////////////////////////////////////////////////////////////

        public static bool J
        {
            get { return platformId == PlatformWindows; }
        }

        public static bool K
        {
            get { return platformId == PlatformWindows && majorVersion == 4 && minorVersion == 0; }
        }

        public static bool L
        {
            get { return platformId == PlatformWindows && majorVersion == 4 && minorVersion == 10; }
        }

        public static bool M
        {
            get { return platformId == PlatformWindows && majorVersion == 4 && minorVersion == 90; }
        }

        public static bool N
        {
            get { return platformId == PlatformNT && majorVersion == 4 && minorVersion == 0; }
        }

        public static bool O
        {
            get { return platformId == PlatformNT && majorVersion == 5 && minorVersion == 0; }
        }

        public static bool P
        {
            // minorVersion >= 1 also matches 5.2, so P and Q are both true on NT 5.2.
            get { return platformId == PlatformNT && majorVersion == 5 && minorVersion >= 1; }
        }

        public static bool Q
        {
            get { return platformId == PlatformNT && majorVersion == 5 && minorVersion == 2; }
        }

        //////////////////////////////////////////////////////////////////////

        public static bool R
        {
            get { return platformId == PlatformNT && majorVersion == 6 && minorVersion == 0; }
        }

        public static bool S
        {
            // Same range as the theme checks, so X can only be true when S is.
            get { return platformId == PlatformNT && (majorVersion > 5 || (majorVersion == 5 && minorVersion >= 1)); }
        }

        public static bool T
        {
            // Any minor version of major 6; false for major 7 or higher.
            get { return platformId == PlatformNT && majorVersion == 6 && minorVersion >= 0; }
        }

        public static bool U
        {
            get { return platformId == PlatformNT && majorVersion == 6 && minorVersion == 1; }
        }

        public static bool V
        {
            get { return platformId == PlatformNT && majorVersion == 6 && minorVersion == 2; }
        }

        //////////////////////////////////////////////////////////////////////

        public static bool W
        {
            // NT 5.0 and every later NT version.
            get { return platformId == PlatformNT && majorVersion >= 5; }
        }

        public static bool X
        {
            get { return themeActive; }
        }

        public static bool Y
        {
            get { return compositionEnabled; }
        }

        //////////////////////////////////////////////////////////////////////

        public static bool Z
        {
            // True for 4-byte pointers; AB is its exact complement.
            get { return IntPtr.Size <= 4; }
        }

        public static bool AB
        {
            get { return IntPtr.Size > 4; }
        }

        //////////////////////////////////////////////////////////////////////

        public static int BB
        {
            get { return platformId; }
        }

        public static int CB
        {
            get { return majorVersion; }
        }

        public static int DB
        {
            get { return minorVersion; }
        }
    }
}
