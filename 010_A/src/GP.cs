/*
 * Returns the error code last set by a platform invoke call on this thread.
 */
namespace A
{
    internal sealed class GP
    {
        internal static readonly GP rw;
        internal static int A() => System.Runtime.InteropServices.Marshal.GetLastWin32Error();
    }
}
