/*
 * Represents a longitude/latitude box whose longitudes may run past ±180. It supports
 * intersection, union and shifting, and checks for crossing the date line.
 */
using System;
using System.Linq;

namespace brivodex.br.utils
{
	using System;


	public class WideGeoExtent
	{
		public readonly Double yMin, xMin, yMax, xMax;

		public WideGeoExtent(double bigLonDegMin, double bigLatDegMin, double bigLonDegMax, double bigLatDegMax)
		{
			xMin = bigLonDegMin;
			xMax = bigLonDegMax;
			yMin = bigLatDegMin;
			yMax = bigLatDegMax;
		}

		/// <summary>
		/// Returns null when the boxes are apart. Boxes that only touch along an edge still give a
		/// zero-width result, so Overlaps counts them as overlapping.
		/// </summary>
		public WideGeoExtent Intersect(WideGeoExtent e2)
		{
			if (yMax < e2.yMin || xMax < e2.xMin || yMin > e2.yMax || xMin > e2.xMax)
				return null;
			return new WideGeoExtent(Math.Max(xMin, e2.xMin), Math.Max(yMin, e2.yMin), Math.Min(xMax, e2.xMax), Math.Min(yMax, e2.yMax));
		}

		public Boolean Overlaps(WideGeoExtent e2)
		{
			return Intersect(e2) != null;
		}


		public WideGeoExtent Union(WideGeoExtent e2)
		{
			return new WideGeoExtent(Math.Min(xMin, e2.xMin), Math.Min(yMin, e2.yMin), Math.Max(xMax, e2.xMax), Math.Max(yMax, e2.yMax));
		}


		/// <summary>
		/// Throws for a box spanning exactly -180 to 180, for one passing both ±180, or for one at
		/// least 360 wide. Otherwise it is true when the box extends past -180 or past 180.
		/// </summary>
		public Boolean HasDateLineCrossing
		{
			get
			{
				if (xMin == -180.0 && xMax == 180.0)
                    throw new ApplicationException("illegal use of +/- 180");
				if ((xMin < -180.0 && xMax > 180.0) || (xMax - xMin >= 360))
					throw new ApplicationException("not ready for two or more date line crossings");
				return (xMin < -180.0 && xMax > -180.0) || (xMin < 180.0 && xMax > 180.0);
			}
		}


		/// <summary>
		/// Gives the longitude shift that brings the overflowing edge back onto ±180. For example,
		/// xMin -190 gives +10 and xMax 185 gives -5.
		/// </summary>
		public double ProposedShift
		{
			get
			{
				if ( !HasDateLineCrossing)
					throw new ApplicationException("no sense to call this if we are not straddling the date line");
				if (xMin < -180.0)
					return -180.0 - xMin;
				if (xMax > 180.0)
					return 180 - xMax;
				throw new ApplicationException("no sense to call this if we are not straddling the date line");
			}
		}


		/// <summary>
		/// Moves only the longitudes; the latitude bounds stay as they are.
		/// </summary>
		public static WideGeoExtent Shift(WideGeoExtent e, double shiftDeg)
		{
			return new WideGeoExtent(e.xMin + shiftDeg, e.yMin, e.xMax + shiftDeg, e.yMax);
		}
	}
}
