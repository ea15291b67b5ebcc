namespace A
{
    /// <summary>
    /// Hidden strings of the skin designer, by number. Like NO, nothing is decoded: each number
    /// gives a neutral name of its own, so keys built from it stay distinct.
    /// </summary>
    internal static class SkinStrings
    {
        internal static string Get(int id)
        {
            return NO.A(id);
        }
    }
}
