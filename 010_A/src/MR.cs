/*
 * Shows a modal message box with the given text and caption.
 */
namespace A;
internal sealed class MR
{
	internal static readonly MR tu = new MR();
	internal static void A(string text, string caption) => System.Windows.Forms.MessageBox.Show(text, caption);
}
