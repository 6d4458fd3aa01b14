/*
 * Holds a contour of several parts whose points carry bearings, built empty or part by part from a
 * projected contour. It offers emptiness, combined extent and longitude shifting computed across
 * all the parts.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace brivodex.br.utils
{
	using System;
	using System.Collections.Generic;


	public class WideGeoContourWithBearing
	{
		/// <summary>
		/// True when Parts is null or empty, or when no part has at least three points. One part
		/// with three or more points is enough to make it non-empty.
		/// </summary>
		public bool IsEmpty
		{
			get
			{
                if (Parts == null || Parts.Count == 0)
                    return true;
				foreach (WideGeoContourPartWithBearing part in Parts)
				{
                    if (part.Points != null && part.Points.Count >= 3 )
						return false;
				}
				return true;
			}
		}

		public List<WideGeoContourPartWithBearing> Parts { get; set; }


		public WideGeoContourWithBearing()
		{
			Parts = new List<WideGeoContourPartWithBearing>();
		}

        public WideGeoContourWithBearing(ProjectedContour c)
		{
			Parts = new List<WideGeoContourPartWithBearing>(c.Parts.Count);
            foreach (ProjectedContourPart part in c.Parts)
			{
				Parts.Add(new WideGeoContourPartWithBearing(part));
			}
		}


		/// <summary>
		/// Merges the extents of all parts into one box. With no parts, the result keeps MaxValue
		/// for the minimums and MinValue for the maximums.
		/// </summary>
		public WideGeoExtent WideExtent
		{
			get
			{
				double bigLatMin = Double.MaxValue;
				double bigLonMin = Double.MaxValue;
				double bigLatMax = Double.MinValue;
				double bigLonMax = Double.MinValue;
				foreach (WideGeoContourPartWithBearing part in Parts)
				{
					WideGeoExtent e = part.WideExtent;
					bigLatMin = Math.Min(bigLatMin, e.yMin);
					bigLatMax = Math.Max(bigLatMax, e.yMax);
					bigLonMin = Math.Min(bigLonMin, e.xMin);
					bigLonMax = Math.Max(bigLonMax, e.xMax);
				}
				return new WideGeoExtent(bigLonMin, bigLatMin, bigLonMax, bigLatMax);
			}
		}


		/// <summary>
		/// Builds a new contour from shifted copies of every part and leaves the source contour
		/// untouched.
		/// </summary>
		public static WideGeoContourWithBearing Shift(WideGeoContourWithBearing c, double shiftDeg)
		{
			WideGeoContourWithBearing result = new WideGeoContourWithBearing();
			result.Parts = new List<WideGeoContourPartWithBearing>(c.Parts.Count);
			foreach (WideGeoContourPartWithBearing p in c.Parts)
				result.Parts.Add(WideGeoContourPartWithBearing.Shift(p, shiftDeg));

			return result;
		}
	}
}
