using System.Windows.Forms;

namespace A
{
    /// <summary>
    /// A skin that can take its background from another control than its parent.
    /// </summary>
    internal interface IAutoEffects
    {
        Control target { get; set; }
    }
}
