/*
 * Six static string-to-int dictionaries with no initializer, so each reads as null until code
 * assigns it.
 */
using System.Collections.Generic;

namespace A
{
    internal class LO
    {
        internal static Dictionary<string, int> A;

        internal static Dictionary<string, int> pz;

        internal static Dictionary<string, int> C;

        internal static Dictionary<string, int> D;

        internal static Dictionary<string, int> E;

        internal static Dictionary<string, int> F;
    }
}
