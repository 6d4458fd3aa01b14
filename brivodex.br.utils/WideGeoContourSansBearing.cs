/*
 * Holds a contour of several parts whose points carry no bearing. The constructors copy each part
 * from a wide contour with bearing, from a projected contour, or from a geo contour that is first
 * converted to wide coordinates. IsEmpty, WideExtent and Shift each work across all the parts.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace brivodex.br.utils
{
	using System;
	using System.Collections.Generic;


	public class WideGeoContourSansBearing
	{
		/// <summary>
		/// True when Parts is null or empty, or when no part has at least three points. A single
		/// part with three or more points makes the contour non-empty.
		/// </summary>
		public bool IsEmpty
		{
			get
			{
				if (Parts == null || Parts.Count == 0)
					return true;
				foreach (WideGeoContourPartSansBearing part in Parts)
				{
					if (part.Points != null && part.Points.Count >= 3)
						return false;
				}
				return true;
			}
		}


		public List<WideGeoContourPartSansBearing> Parts { get; set; }

		public WideGeoContourSansBearing()
		{
			Parts = new List<WideGeoContourPartSansBearing>();
		}

		/// <summary>
		/// The needsShift flag returned by ConvertToWide is not used here; the converted parts are
		/// copied as they are.
		/// </summary>
		public WideGeoContourSansBearing(GeoContourWithBearing c, bool isATA)
		{
            bool needsShift;
            WideGeoContourWithBearing wideContour = GISUtils.ConvertToWide(c, isATA, out needsShift);
			Parts = new List<WideGeoContourPartSansBearing>(wideContour.Parts.Count);
			foreach (WideGeoContourPartWithBearing contourPart in wideContour.Parts)
			{
				Parts.Add(new WideGeoContourPartSansBearing(contourPart));
			}
		}

		public WideGeoContourSansBearing(WideGeoContourWithBearing c)
		{
			Parts = new List<WideGeoContourPartSansBearing>(c.Parts.Count);
			foreach (WideGeoContourPartWithBearing contourPart in c.Parts)
			{
				Parts.Add(new WideGeoContourPartSansBearing(contourPart));
			}
		}

        public WideGeoContourSansBearing(ProjectedContour c)
		{
			Parts = new List<WideGeoContourPartSansBearing>(c.Parts.Count);
            foreach (ProjectedContourPart contourPart in c.Parts)
			{
				Parts.Add(new WideGeoContourPartSansBearing(contourPart));
			}
		}


		/// <summary>
		/// Merges the extents of all parts into one box. With no parts, the result keeps its
		/// starting values: MaxValue for the minimums and MinValue for the maximums.
		/// </summary>
		public WideGeoExtent WideExtent
		{
			get
			{
				double bigLatMin = Double.MaxValue;
				double bigLonMin = Double.MaxValue;
				double bigLatMax = Double.MinValue;
				double bigLonMax = Double.MinValue;
				foreach (WideGeoContourPartSansBearing part in Parts)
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
		/// Returns a new contour in which every part is shifted by shiftLongDeg in longitude; the
		/// source contour is not modified.
		/// </summary>
		public static WideGeoContourSansBearing Shift(WideGeoContourSansBearing c, double shiftLongDeg)
		{
			WideGeoContourSansBearing result = new WideGeoContourSansBearing();
			result.Parts = new List<WideGeoContourPartSansBearing>(c.Parts.Count);
			foreach (WideGeoContourPartSansBearing p in c.Parts)
				result.Parts.Add(WideGeoContourPartSansBearing.Shift(p, shiftLongDeg));

			return result;
		}
	}
}
