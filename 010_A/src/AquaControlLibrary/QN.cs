/*
 * Subclasses a window by handle and answers message code 37176 by setting the skin's XB text color
 * and YB background on the message's C device context, then returning the skin's AC brush in D;
 * every other code goes to the base.
 */
using System;

namespace AquaControlLibrary;

internal sealed class QN : a
{
	private ME skin;

	public override object GJ
	{
		get
		{
			return skin;
		}
		set
		{
			skin = (ME)value;
			base.GJ = value;
		}
	}

	public QN(nint handle)
		: base(handle)
	{
	}

	protected override void QJ(ref a.N message)
	{
		int code = message.ac;
		if (code == 37176)
		{
			OnColorRequest(ref message);
		}
		else
		{
			base.QJ(ref message);
		}
	}

	protected override void RJ(bool disposing)
	{
		if (disposing && !KJ)
		{
			skin = null;
		}
		base.RJ(disposing);
	}

	private void OnColorRequest(ref a.N message)
	{
		CD.Q(message.C, skin.XB.Z);
		CD.P(message.C, skin.YB.Z);
		message.D = skin.AC.H;
	}

	protected override void UJ(nint handle)
	{
		base.UJ(handle);
	}
}
