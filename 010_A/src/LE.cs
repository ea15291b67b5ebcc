/*
 * Extends D with a single read-only TI property YB.
 */
namespace A
{
	internal interface LE : D
	{
		TI YB
		{
			get;			
		}
    }
}
