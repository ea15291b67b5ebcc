/*
 * Extends D with two read-only TI properties, XB and YB, and a GJ.
 */
namespace A
{
    internal interface ME : D
	{
		TI XB
		{
			get;			
		}
		
		TI YB
		{
			get;			
		}
				
		GJ AC
		{
			get;			
		}
    }
}
