namespace TelsaNex.AquaSkin;

/// <summary>
/// Lists all possible targets for the automatic mode.
/// </summary>
public enum TargetControls
{
    /// <summary>
    /// No controls are targeted. The automatic mode is disabled in this case.
    /// </summary>
    None = 0,

    /// <summary>
    /// Shows that all forms shall be skinned automatically.
    /// </summary>
    Forms = 1,

    /// <summary>
    /// Shows that all controls shall be skinned automatically.
    /// </summary>
    Controls = 2,

    /// <summary>
    /// Shows that all forms and controls shall be skinned automatically.
    /// </summary>
    FormsAndControls = 3,

    /// <summary>
    /// Shows that only controls that are tagged to be skinned shall use
    /// the skin in the automatic mode.
    /// </summary>
    TaggedControls = 4
}
