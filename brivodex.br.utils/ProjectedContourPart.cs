/*
 * A single ring of ProjectedPoint values. Wide parts are copied into a new list that holds the
 * same point objects. Geo parts become new ProjectedPoint values built from their degrees, which
 * drops any bearing and sets PointOrigin.Unknown. Shift builds a new part, and WideExtent runs
 * GISUtils.GetExtent over the points on each access.
 */
namespace brivodex.br.utils
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    public class ProjectedContourPart
    {
        public List<ProjectedPoint> Points { get; set; }


        public ProjectedContourPart()
        {
            Points = new List<ProjectedPoint>();
        }

        /// <summary>
        /// The list is new, but its elements are the source's point instances. The two parts share
        /// points, and only changes to the lists stay separate.
        /// </summary>
        public ProjectedContourPart(WideGeoContourPartWithBearing part)
        {
            Points = new List<ProjectedPoint>(part.Points);
        }

        public ProjectedContourPart(GeoContourPartWithBearing part)
        {
            // Longitude and latitude become X and Y. The bearing and the source origin are dropped
            // in favour of PointOrigin.Unknown.
            Points = new List<ProjectedPoint>(part.Points.Select(p => new ProjectedPoint(p.LongitudeAsDegrees, p.LatitudeAsDegrees, PointOrigin.Unknown)));
        }

        public ProjectedContourPart(GeoContourPart part)
        {
            Points = new List<ProjectedPoint>(part.Points.Select(p => new ProjectedPoint(p.LongitudeAsDegrees, p.LatitudeAsDegrees, PointOrigin.Unknown)));
        }

        public ProjectedContourPart(WideGeoContourPartSansBearing part)
        {
            Points = new List<ProjectedPoint>(part.Points);
        }

        public static ProjectedContourPart Shift(ProjectedContourPart part, double xShiftDeg)
        {
            return Shift(part, xShiftDeg, 0.0);
        }
        public static ProjectedContourPart Shift(ProjectedContourPart part, double xShiftDeg, double yShiftDeg)
        {
            var part2 = new ProjectedContourPart();
            part2.Points = new List<ProjectedPoint>(part.Points.Count);
            foreach (var p in part.Points)
            {
                part2.Points.Add(ProjectedPoint.Shift(p, xShiftDeg, yShiftDeg));
            }

            return part2;
        }

        public ProjectedExtent WideExtent
        {
            get { return GISUtils.GetExtent(Points); }
        }
    }
}
