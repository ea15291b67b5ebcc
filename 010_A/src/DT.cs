/*
 * Returns the character at index; an index out of range throws IndexOutOfRangeException.
 */
namespace A
{
    internal sealed class DT
    {
        protected internal static readonly DT rc;
        internal static char A(string text, int index) => text[index];
    }
}
