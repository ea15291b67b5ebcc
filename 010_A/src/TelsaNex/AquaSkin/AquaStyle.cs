namespace TelsaNex.AquaSkin;

/// <summary>
/// Determines the style of an AquaSkin based style.
/// </summary>
public enum AquaStyle
{
    /// <summary>
    /// Mac OS X Tiger
    /// </summary>
    Tiger,

    /// <summary>
    /// Mac OS X Panther
    /// </summary>
    Panther,

    /// <summary>
    /// Mac OS X Leopard
    /// </summary>
    Leopard,

    /// <summary>
    /// iTunes
    /// </summary>
    iTunes,

    /// <summary>
    /// Brushed steel style.
    /// </summary>
    Brushed
}
