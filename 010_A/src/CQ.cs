/*
 * Creates an InvalidOperationException carrying the message, returning it without throwing.
 */
namespace A
{
    internal sealed class CQ
    {
        internal static readonly CQ qr;
        internal static System.Exception A(string message) => new System.InvalidOperationException(message);
    }
}
