/*
 * Holds one contour part as a list of points without bearing. A part is built empty, or copied
 * point by point (X, Y and origin) from a part with bearing or from a projected part.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace brivodex.br.utils
{
	using System;
	using System.Collections.Generic;


	public class WideGeoContourPartSansBearing
	{
		public List<WideGeoPointSansBearing> Points { get; set; }

		public WideGeoContourPartSansBearing()
		{
			Points = new List<WideGeoPointSansBearing>();
		}

        public WideGeoContourPartSansBearing(WideGeoContourPartWithBearing part)
		{
			Points = new List<WideGeoPointSansBearing>(part.Points.Count);
            for (int k = 0; k < part.Points.Count; k++)
                Points.Add(new WideGeoPointSansBearing(part.Points[k].X, part.Points[k].Y, part.Points[k].origin));
		}

        public WideGeoContourPartSansBearing(ProjectedContourPart part)
		{
			Points = new List<WideGeoPointSansBearing>(part.Points.Count);
            for (int k = 0; k < part.Points.Count; k++)
                Points.Add(new WideGeoPointSansBearing(part.Points[k].X, part.Points[k].Y, part.Points[k].origin));
		}


		/// <summary>
		/// Recomputed from Points on every read, so it reflects the current list.
		/// </summary>
		public WideGeoExtent WideExtent { get { return GISUtils.GetExtent(Points); } }


		/// <summary>
		/// Returns a new part with each point moved by shiftLongDeg in X, leaving the input part
		/// and its points unchanged.
		/// </summary>
		public static WideGeoContourPartSansBearing Shift(WideGeoContourPartSansBearing part, double shiftLongDeg)
		{
			WideGeoContourPartSansBearing result = new WideGeoContourPartSansBearing();
			result.Points = new List<WideGeoPointSansBearing>(part.Points.Count);
			foreach (WideGeoPointSansBearing po in part.Points)
				result.Points.Add(WideGeoPointSansBearing.Shift(po, shiftLongDeg));

			return result;
		}
	}
}
