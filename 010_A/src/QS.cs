/*
 * Holds just one static readonly instance, created during type initialization.
 */
namespace A;
internal sealed class QS
{
	internal static readonly QS vb = new QS();
}
