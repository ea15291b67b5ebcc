namespace TelsaNex.AquaSkin;

/// <summary>
/// Enumerates all possible shadow styles for the frame of floating windows.
/// </summary>
public enum ShadowStyle
{
    /// <summary>
    /// Draws a small shadow.
    /// </summary>
    Small = 1,

    /// <summary>
    /// Draws a medium sized shadow.
    /// </summary>
    Medium = 2,

    /// <summary>
    /// Draws a bold shadow.
    /// </summary>
    Bold = 3
}
