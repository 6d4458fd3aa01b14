/*
 * Builds contours whose points each carry a bearing, converting projected or wide contours one
 * part at a time. For inputs without bearings, a part's constructor folds longitudes back by 360
 * when beyond ±180. It drops a repeated closing point and stores, for each vertex, the theta that
 * IdwmUtil.GEOPPDA returns toward the next vertex, wrapping from the last vertex to the first.
 * Inputs that already carry bearings keep them. Reverse on a part reorders it and recomputes every
 * bearing.
 */
namespace brivodex.br.utils
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using brivodex.br.sts;

    public class GeoContourWithBearing
    {
        /// <summary>
        /// The constructors differ only in source type. Each fills a list sized to the source, and
        /// the per-part rules live in GeoContourPartWithBearing.
        /// </summary>
        public GeoContourWithBearing(ProjectedContour c)
        {
            Parts = new List<GeoContourPartWithBearing>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                Parts.Add(new GeoContourPartWithBearing(part));
            }
        }

        public GeoContourWithBearing(WideGeoContourSansBearing c)
        {
            Parts = new List<GeoContourPartWithBearing>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                Parts.Add(new GeoContourPartWithBearing(part));
            }
        }

        public GeoContourWithBearing(WideGeoContourWithBearing c)
        {
            Parts = new List<GeoContourPartWithBearing>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                Parts.Add(new GeoContourPartWithBearing(part));
            }
        }

        public bool IsEmpty
        {
            get
            {
                if (Parts == null || Parts.Count == 0)
                    return true;

                foreach (GeoContourPartWithBearing part in Parts)
                {
                    if (part.Points != null && part.Points.Count>=3)
                        return false;
                }

                return true;
            }
        }
        public List<GeoContourPartWithBearing> Parts { get; set; }

        public GeoContourWithBearing()
        {
            Parts = new List<GeoContourPartWithBearing>();
        }

        /// <summary>
        /// Merges the part extents by taking the min and max of each bound, passing isATA through
        /// to each part. With no parts, the starting values come back, so xMin is double.MaxValue
        /// and xMax is double.MinValue.
        /// </summary>
        public WideGeoExtent WideExtent(bool isATA)
        {
            var yMin = double.MaxValue;
            var xMin = double.MaxValue;
            var yMax = double.MinValue;
            var xMax = double.MinValue;

            foreach (var part in Parts)
            {
                var ext = part.WideExtent(isATA);
                yMin = Math.Min(yMin, ext.yMin);
                yMax = Math.Max(yMax, ext.yMax);
                xMin = Math.Min(xMin, ext.xMin);
                xMax = Math.Max(xMax, ext.xMax);
            }

            return new WideGeoExtent(xMin, yMin, xMax, yMax);
        }

        /// <summary>
        /// Same layout as the other contour dumps, except that each point line adds the bearing as
        /// a third field: longitude;latitude;bearing.
        /// </summary>
        public override string ToString()
        {
            if (IsEmpty)
                return "nb_points=0" + Environment.NewLine;

            var sb = new StringBuilder();

            sb.AppendLine("nb_parts="+Parts.Count);
            foreach (var part in Parts)
            {
                sb.AppendLine("nb_points="+part.Points.Count);
                foreach (var p in part.Points)
                {
                    sb.AppendLine(p.LongitudeAsDegrees+";"+p.LatitudeAsDegrees+";"+p.BearingInDegrees);
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Moves longitude only, since this class has no latitude overload. The bearings are
        /// copied, not recomputed.
        /// </summary>
        public static GeoContourWithBearing Shift(GeoContourWithBearing c, double shiftDeg)
        {
            var c2 = new GeoContourWithBearing();
            c2.Parts = new List<GeoContourPartWithBearing>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                c2.Parts.Add(GeoContourPartWithBearing.Shift(part, shiftDeg));
            }

            return c2;
        }
    }

    /// <summary>
    /// Stores a ring's vertices in order, each with the bearing toward the following vertex. A
    /// closed ring is stored without its duplicate closing point.
    /// </summary>
    public class GeoContourPartWithBearing
    {
        public List<GeoPointWithBearing> Points { get; set; }

        public GeoContourPartWithBearing()
        {
            Points = new List<GeoPointWithBearing>();
        }

        /// <summary>
        /// The part must hold at least one point, because the first and last points are compared
        /// before the loop. Every point must also carry an origin other than PointOrigin.Unknown,
        /// or GeoPointWithBearing throws.
        /// </summary>
        public GeoContourPartWithBearing(ProjectedContourPart part)
        {
            Points = new List<GeoPointWithBearing>(part.Points.Count);
            bool closed = false;
            // With points A,B,C,A the ring is closed, so c is 3 and C's bearing is taken toward A.
            // With A,B,C nothing is dropped, and C still points back to A.
            if (part.Points[0].X == part.Points[part.Points.Count - 1].X &&
                part.Points[0].Y == part.Points[part.Points.Count - 1].Y)
            {
                closed = true;
            }

            var c = (closed ? part.Points.Count - 1 : part.Points.Count);
            for (var pix = 0; pix < c; pix++)
            {
                var p = part.Points[pix];
                var p2 = pix == c - 1 ? part.Points[0] : part.Points[pix + 1];
                double theta, dist;
                // Folding is a single step: 190 becomes -170 and -200 becomes 160. Exactly 180 or
                // -180 is kept, and inputs beyond ±540 stay outside the range.
                var longitude = p.X > 180.0 ? p.X - 360.0 : (p.X < -180.0 ? p.X + 360.0 : p.X);
                var longitude2 = p2.X > 180.0 ? p2.X - 360.0 : (p2.X < -180.0 ? p2.X + 360.0 : p2.X);
                // Only theta is kept as the stored bearing; dist is unused. Both ends are folded
                // first, so a segment crossing the date line is measured between folded
                // longitudes.
                IdwmUtil.GEOPPDA(GISUtils.GetRadians(longitude), GISUtils.GetRadians(p.Y),
                    GISUtils.GetRadians(longitude2), GISUtils.GetRadians(p2.Y), out dist, out theta);
                Points.Add(GeoPointWithBearing.FromDegrees(longitude, p.Y, theta, p.origin));
            }
        }

        public GeoContourPartWithBearing(WideGeoContourPartSansBearing part)
        {
            Points = new List<GeoPointWithBearing>(part.Points.Count);

            bool closed = false;
            if (part.Points[0].X == part.Points[part.Points.Count - 1].X &&
                part.Points[0].Y == part.Points[part.Points.Count - 1].Y)
            {
                closed = true;
            }

            var c = (closed ? part.Points.Count - 1 : part.Points.Count);
            for (var pix = 0; pix < c; pix++)
            {
                var p = part.Points[pix];
                var p2 = pix == c - 1 ? part.Points[0] : part.Points[pix + 1];
                double theta, dist;
                var longitude = p.X > 180.0 ? p.X - 360.0 : (p.X < -180.0 ? p.X + 360.0 : p.X);
                var longitude2 = p2.X > 180.0 ? p2.X - 360.0 : (p2.X < -180.0 ? p2.X + 360.0 : p2.X);
                IdwmUtil.GEOPPDA(GISUtils.GetRadians(longitude), GISUtils.GetRadians(p.Y),
                    GISUtils.GetRadians(longitude2), GISUtils.GetRadians(p2.Y), out dist, out theta);
                Points.Add(GeoPointWithBearing.FromDegrees(longitude, p.Y, theta, p.origin));
            }
        }

        /// <summary>
        /// The given bearings are reused as they are, not recomputed. The closing duplicate is
        /// still dropped, and longitudes are folded the same way.
        /// </summary>
        public GeoContourPartWithBearing(WideGeoContourPartWithBearing part)
        {
            Points = new List<GeoPointWithBearing>(part.Points.Count);

            bool closed = false;
            if (part.Points[0].X == part.Points[part.Points.Count - 1].X &&
                part.Points[0].Y == part.Points[part.Points.Count - 1].Y)
            {
                closed = true;
            }

            var c = (closed ? part.Points.Count - 1 : part.Points.Count);
            for (var pix = 0; pix < c; pix++)
            {
                var p = part.Points[pix];
                var longitude = p.X > 180.0 ? p.X - 360.0 : (p.X < -180.0 ? p.X + 360.0 : p.X);
                Points.Add(GeoPointWithBearing.FromDegrees(longitude, p.Y, p.BearingInDegrees, p.origin));
            }
        }

        /// <summary>
        /// The points are first passed to
        /// GISUtils.CheckForDateLineCrossingAndMakeBigExtentIfNecessary, which fills realpts using
        /// isATA. The extent is then taken from realpts, not from Points.
        /// </summary>
        public WideGeoExtent WideExtent(bool isATA)
        {
            var realpts = new List<WideGeoPointWithBearing>();
            GISUtils.CheckForDateLineCrossingAndMakeBigExtentIfNecessary(Points, realpts, isATA);
            return GISUtils.GetExtent(realpts);
        }

        /// <summary>
        /// Reversing the order changes which vertex comes next, so every bearing is recomputed
        /// toward the new next vertex, and the last one points to the first. Overwriting
        /// Points[pix] does not affect later steps, because only the coordinates of the next point
        /// are read and they are copied unchanged.
        /// </summary>
        public void Reverse()
        {
            Points.Reverse();
            for (var pix = 0; pix < Points.Count; pix++)
            {
                var p = Points[pix];
                var p2 = pix == Points.Count - 1 ? Points[0] : Points[pix + 1];
                double theta, dist;
                IdwmUtil.GEOPPDA(p.LongitudeAsRadians, p.LatitudeAsRadians, p2.LongitudeAsRadians, p2.LatitudeAsRadians,
                    out dist, out theta);
                Points[pix] = GeoPointWithBearing.FromDegrees(Points[pix].LongitudeAsDegrees,
                    Points[pix].LatitudeAsDegrees, theta, Points[pix].origin);
            }
        }

        /// <summary>
        /// Longitude is wrapped once into [-180,180), as in GeoContourPart.Shift. Latitude, bearing
        /// and origin are copied, so the bearings are not recomputed for the moved position.
        /// </summary>
        public static GeoContourPartWithBearing Shift(GeoContourPartWithBearing part, double shiftDeg)
        {
            var part2 = new GeoContourPartWithBearing();
            part2.Points = new List<GeoPointWithBearing>(part.Points.Count);
            foreach (var p in part.Points)
            {
                var lon = p.LongitudeAsDegrees + shiftDeg;
                if (lon < -180.0)
                    lon += 360.0;
                else if (lon >= 180.0)
                    lon -= 360.0;
                part2.Points.Add(GeoPointWithBearing.FromDegrees(lon, p.LatitudeAsDegrees, p.BearingInDegrees, p.origin));
            }

            return part2;
        }
    }
}
