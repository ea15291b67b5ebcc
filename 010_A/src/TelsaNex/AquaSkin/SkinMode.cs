namespace TelsaNex.AquaSkin;

/// <summary>
/// Defines the mode of an AquaSkin.
/// </summary>
public enum SkinMode
{
    /// <summary>
    /// Manual skin mode.
    /// </summary>
    Manual,

    /// <summary>
    /// Automatic skin mode.
    /// </summary>
    Automatic
}
