/*
 * Shared base interface extended by many drawing interfaces here: it creates a QJ for a Size,
 * resolves KnownColor or CH values to TI and GJ, and exposes two GJ and eight bool properties.
 */
using System.Drawing;

namespace A
{
	internal interface D
	{
		QJ IB(Size size);
		TI JB(KnownColor color);
		GJ KB(KnownColor color);
		TI JB(CH color);
		GJ KB(CH color);
		GJ LB { get; }
		GJ MB { get; }
		bool NB { get; }
		bool OB { get; }
		bool PB { get; }
		bool QB { get; }
		bool RB { get; }
		bool SB { get; }
		bool TB { get; }
		bool UB { get; }
	}
}
