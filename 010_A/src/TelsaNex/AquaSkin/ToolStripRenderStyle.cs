/*
 * Three render style options, System, Professional and Mixed, numbered zero to two.
 */
namespace TelsaNex.AquaSkin;

public enum ToolStripRenderStyle
{
    System,
    Professional,
    Mixed
}
