/*
 * Creates an ArgumentException carrying the message, returning it without throwing.
 */
namespace A
{
    internal sealed class AT
    {
        internal static readonly AT qe;
        internal static System.Exception A(string message) => new System.ArgumentException(message);
    }
}
