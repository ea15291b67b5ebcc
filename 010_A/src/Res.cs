namespace A
{
    /// <summary>
    /// Hidden resource text. It is not decoded: a neutral format that names the missing
    /// resource and reveals nothing else.
    /// </summary>
    internal static class Res
    {
        internal static string ResourceManager_m1 => "{0}";
    }
}
