using System.Globalization;

namespace A
{
    /// <summary>
    /// The library's own strings are kept hidden, by number. They are not decoded here: each
    /// number gives a neutral name of its own ("s" and the number), which reveals nothing. So
    /// names compared with it do not match, texts formatted with it show only that name, and
    /// registry or resource names built from it stay distinct.
    /// </summary>
    internal static class NO
    {
        internal static string A(int id)
        {
            return "s" + id.ToString(CultureInfo.InvariantCulture);
        }
    }
}
