/*
 * Keeps the geometry of a horizontal scroll bar laid out along IB..LB. QD stores the range, page
 * size and position, and DD carves arrows and a track out of an area. CalculateThumb places the
 * thumb and the segments to its left and right. RD moves the thumb to a dragged point, YD derives
 * a position from the thumb's offset, and ED hit-tests a point against the parts in order.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace AquaControlLibrary;

internal sealed class NN : MH, IF
{
	private const int MinimumThumbWidth = 6;

	private const int MinimumTrackWidth = 15;

	private int arrowLength;

	private int minimum;

	private int maximum;

	private int visiblePageSize;

	private int position;

	private int pageSize;

	private DJ[] parts;

	private DJ bounds;

	private DJ track;

	private DL owner;

	private bool visible;

	private bool alwaysVisible;

	public int GE
	{
		get
		{
			return arrowLength;
		}
		set
		{
			arrowLength = value;
		}
	}

	public bool HE
	{
		get
		{
			return visible;
		}
		set
		{
			visible = value;
		}
	}

	public bool IE
	{
		get
		{
			return alwaysVisible;
		}
		set
		{
			alwaysVisible = value;
		}
	}

	public DL FE
	{
		get
		{
			return owner;
		}
		set
		{
			owner = value;
		}
	}

	/// <summary>
	/// JE and KE report whether the thumb touches the track's LB edge or its IB edge.
	/// </summary>
	public bool JE => parts[2].LB == track.LB;

	public bool KE => parts[2].IB == track.IB;

	public SG SD => SG.A;

	public int TD => minimum;

	public int UD => maximum;

	public int VD => pageSize;

	public int WD => visiblePageSize;

	public int XD => position;

	public int YD => CalculatePosition();

	public DJ ZD => parts[0];

	public DJ AE => parts[1];

	public DJ BE => parts[2];

	public DJ CE => track;

	public DJ DE => parts[4];

	public DJ EE => parts[5];

	public DJ[] FD => parts;

	public DJ GD => bounds;

	public NN()
	{
		parts = new DJ[7];
		minimum = 0;
		maximum = 100;
		arrowLength = QU.A();
	}

	public void QD(int newMinimum, int newMaximum, int newPosition, int newPageSize)
	{
		minimum = newMinimum;
		maximum = newMaximum;
		pageSize = newPageSize;
		int range = maximum - minimum + 1;
		visiblePageSize = UT.A(RU.A(0, newPageSize), range);
		position = RU.A(newPosition, minimum);
		// Position is clamped so the whole visible page fits: range 0..100 with page 10 allows
		// positions 0..91.
		position = UT.A(position, maximum - RU.A(visiblePageSize - 1, 0));
		parts[2] = CalculateThumb();
	}

	public void RD(EJ point)
	{
		DJ thumb = parts[2];
		int left = point.N;
		if (left < track.IB)
		{
			left = track.IB;
		}
		if (left + thumb.TB > track.LB)
		{
			left = track.LB - thumb.TB;
		}
		// Clamped above so the thumb's full TB width stays within the track.
		parts[2].HB = left;
		thumb.HB = left;
		parts[4] = new DJ(track.IB, track.KB, thumb.IB, track.MB);
		parts[5] = new DJ(thumb.LB, track.KB, track.LB, track.MB);
	}

	public TG ED(EJ point)
	{
		if (bounds.M(point))
		{
			if (parts[0].M(point))
			{
				return TG.B;
			}
			if (parts[1].M(point))
			{
				return TG.C;
			}
			if (parts[2].M(point))
			{
				return TG.D;
			}
			if (parts[4].M(point))
			{
				return TG.E;
			}
			// Any remaining point inside bounds lies to the right of the thumb.
			return TG.F;
		}
		return TG.A;
	}

	int IF.ED(EJ point)
	{
		return (int)ED(point);
	}

	public void DD(DJ area)
	{
		bounds = area;
		int arrow = arrowLength;
		if (area.TB < arrow * 2)
		{
			// The area is too narrow for two full arrows, so each arrow takes half the width.
			arrow = area.TB / 2;
		}
		parts[0] = new DJ(area.IB, area.KB, area.IB + arrow, area.MB);
		parts[1] = new DJ(area.LB - arrow, area.KB, area.LB, area.MB);
		track = new DJ(area.IB + arrow, area.KB, area.LB - arrow, area.MB);
		parts[2] = CalculateThumb();
	}

	private DJ CalculateThumb()
	{
		DJ thumb = DJ.K;
		if (visiblePageSize >= 0 && visiblePageSize <= maximum && maximum != minimum && track.TB > 15)
		{
			// Length is the visible page's share of the track with a 15-pixel floor; page 10 over
			// 0..100 on a 300-pixel track gives 9*300/100 = 27.
			int length = (visiblePageSize - 1) * track.TB / (maximum - minimum);
			if (length < 15)
			{
				length = 15;
			}
			if (length > track.TB)
			{
				length = track.TB;
			}
			int span = maximum - minimum - visiblePageSize;
			if (span == 0)
			{
				span = 1;
			}
			// Position 45 over span 90 then gives (300 - 27)*45/90 = 136, since integer division
			// drops the .5.
			int offset = (track.TB - length) * (position - minimum) / span;
			if (track.IB + offset + length > track.LB)
			{
				offset = track.TB - length;
			}
			thumb = new DJ(track.IB + offset, track.KB, track.IB + offset + length, track.MB);
			parts[4] = new DJ(track.IB, track.KB, thumb.IB, track.MB);
			parts[5] = new DJ(thumb.LB, track.KB, track.LB, track.MB);
		}
		else
		{
			// When there is no thumb, the track splits at its horizontal midpoint.
			parts[4] = new DJ(track.IB, track.KB, track.IB + track.TB / 2, track.MB);
			parts[5] = new DJ(track.IB + track.TB / 2, track.KB, track.LB, track.MB);
		}
		return thumb;
	}

	private int CalculatePosition()
	{
		DJ thumb = parts[2];
		int travel = track.TB - thumb.TB;
		if (travel != 0)
		{
			// Computed in double and passed through SU.A before the cast; offset 136 over travel
			// 273 with 91 steps gives about 45.33 before SU.A is applied.
			return minimum + (int)SU.A((double)(thumb.IB - track.IB) * (double)(maximum - minimum - visiblePageSize + 1) / (double)travel);
		}
		return minimum;
	}
}
