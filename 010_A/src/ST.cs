/*
 * Creates, without throwing it, an ArgumentException with a message and a parameter name.
 */
namespace A;
internal sealed class ST
{
	internal static readonly ST vs = new ST();
	internal static System.Exception A(string message, string paramName) => new System.ArgumentException(message, paramName);
}
