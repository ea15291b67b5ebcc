/*
 * Keeps the geometry of a vertical scroll bar. QD stores the range, page size and position, and DD
 * splits an area into two arrows and a track. CalculateThumb then places the thumb and the track
 * segments above and below it. RD moves the thumb to a dragged point, YD turns the thumb's offset
 * back into a position, and ED hit-tests a point against the parts. Thumb geometry depends on both
 * QD and DD, so each of them rebuilds it.
 */
using System;
using System.Windows.Forms;

namespace AquaControlLibrary;

internal sealed class MN : MH, IF
{
	private const int MinimumTrackLength = 12;

	private const int MinimumThumbLength = 12;

	/// <summary>
	/// Slots 0 and 1 hold the arrows, slot 2 the thumb, and slots 4 and 5 the track segments on
	/// either side of it.
	/// </summary>
	private DJ[] parts;

	private DJ bounds;

	private DJ track;

	private DL owner;

	private int arrowLength;

	private int minimum;

	private int maximum;

	private int visiblePageSize;

	private int pageSize;

	private int position;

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

	public SG SD => SG.B;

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

	/// <summary>
	/// Shown only when enabled; when not forced visible, a minimum and maximum both zero hides it.
	/// </summary>
	public bool NE
	{
		get
		{
			if (visible)
			{
				if (!alwaysVisible)
				{
					if (minimum == 0)
					{
						return maximum != 0;
					}
					return true;
				}
				return true;
			}
			return false;
		}
	}

	public MN()
	{
		parts = new DJ[7];
		minimum = 0;
		maximum = 100;
		arrowLength = System.Windows.Forms.SystemInformation.VerticalScrollBarArrowHeight;
	}

	public void QD(int newMinimum, int newMaximum, int newPosition, int newPageSize)
	{
		minimum = newMinimum;
		maximum = newMaximum;
		pageSize = newPageSize;
		int range = maximum - minimum + 1;
		// The range is inclusive: 0..100 with position 95 and page 10 gives range 101, a visible
		// page of 10, and a position clamped to 100 - 9 = 91.
		visiblePageSize = System.Math.Min(System.Math.Max(0, newPageSize), range);
		position = System.Math.Max(newPosition, minimum);
		position = System.Math.Min(position, maximum - System.Math.Max(visiblePageSize - 1, 0));
		parts[2] = CalculateThumb();
	}

	public void RD(EJ point)
	{
		DJ thumb = parts[2];
		int top = point.O;
		if (top < track.KB)
		{
			top = track.KB;
		}
		// Keeps the whole thumb inside the track when it is dragged past the track's end.
		if (top + thumb.UB > track.MB)
		{
			top = track.MB - thumb.UB;
		}
		parts[2].JB = top;
		thumb.JB = top;
		parts[4] = new DJ(track.IB, track.KB, track.LB, thumb.KB);
		parts[5] = new DJ(track.IB, thumb.MB, track.LB, track.MB);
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
			// Any other point inside bounds lies below the thumb, because the earlier tests have
			// already claimed the arrows, the thumb and the upper segment.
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
		if (area.UB < arrow * 2)
		{
			// The area is too short for two full arrows, so each arrow gets half of it.
			arrow = area.UB / 2;
		}
		parts[0] = new DJ(area.IB, area.KB, area.LB, area.KB + arrow);
		parts[1] = new DJ(area.IB, area.MB - arrow, area.LB, area.MB);
		track = new DJ(area.IB, area.KB + arrow, area.LB, area.MB - arrow);
		parts[2] = CalculateThumb();
	}

	private DJ CalculateThumb()
	{
		DJ thumb = DJ.K;
		if (visiblePageSize >= 0 && visiblePageSize <= maximum && maximum != minimum && track.UB > 12)
		{
			// Length is the visible page's share of the track, computed in long, then held to
			// 12..track length; page 10 over 0..100 on a 200-pixel track gives 9*200/100 = 18.
			int length = (int)((long)(visiblePageSize - 1) * (long)track.UB / (maximum - minimum));
			if (length < 12)
			{
				length = 12;
			}
			if (length > track.UB)
			{
				length = track.UB;
			}
			int span = maximum - minimum - visiblePageSize;
			if (span == 0)
			{
				span = 1;
			}
			// With position 45 and span 100 - 0 - 10 = 90, the offset is (200 - 18)*45/90 = 91.
			int offset = (int)((long)(track.UB - length) * (long)(position - minimum) / span);
			if (track.KB + offset + length > track.MB)
			{
				offset = track.UB - length;
			}
			thumb = new DJ(track.IB, track.KB + offset, track.LB, track.KB + offset + length);
			parts[4] = new DJ(track.IB, track.KB, track.LB, thumb.KB);
			parts[5] = new DJ(track.IB, thumb.MB, track.LB, track.MB);
		}
		else
		{
			// When there is no thumb, the track is split at its midpoint into the two segments.
			parts[4] = new DJ(track.IB, track.KB, track.LB, track.KB + track.UB / 2);
			parts[5] = new DJ(track.IB, track.KB + track.UB / 2, track.LB, track.MB);
		}
		return thumb;
	}

	private int CalculatePosition()
	{
		DJ thumb = parts[2];
		int travel = track.MB - thumb.UB - track.KB;
		if (travel != 0)
		{
			// Reverses the offset formula: offset 91 over travel 182 with 91 steps gives 91*91/182
			// = 45 after integer division.
			return minimum + (int)((long)(thumb.KB - track.KB) * (long)(maximum - minimum - visiblePageSize + 1) / travel);
		}
		return minimum;
	}
}
