namespace brivodex.br.utils
{
    using System.Collections.Generic;
    using brivodex.br.sts;

    /// <summary>
    /// One ring of wide points (X may go beyond ±180) that carry bearings; the bearing twin of
    /// WideGeoContourPartSansBearing.
    /// </summary>
    public class WideGeoContourPartWithBearing
    {
        public List<WideGeoPointWithBearing> Points { get; set; }

        public WideGeoContourPartWithBearing()
        {
            Points = new List<WideGeoPointWithBearing>();
        }

        /// <summary>
        /// Each point gets the great-circle bearing toward the next one, the last toward the first.
        /// </summary>
        public WideGeoContourPartWithBearing(ProjectedContourPart part)
        {
            Points = new List<WideGeoPointWithBearing>(part.Points.Count);
            for (int k = 0; k < part.Points.Count; k++)
            {
                ProjectedPoint p = part.Points[k];
                ProjectedPoint p2 = part.Points[(k + 1) % part.Points.Count];
                double dist, azm;
                IdwmUtil.GEOPPDA(GISUtils.GetRadians(p.X), GISUtils.GetRadians(p.Y), GISUtils.GetRadians(p2.X), GISUtils.GetRadians(p2.Y), out dist, out azm);
                Points.Add(new WideGeoPointWithBearing(p.X, p.Y, azm, p.origin));
            }
        }

        public void AddPoints(List<WideGeoPointWithBearing> points)
        {
            Points.AddRange(points);
        }

        public WideGeoExtent WideExtent { get { return GISUtils.GetExtent(Points); } }

        /// <summary>
        /// Returns a new part; only longitudes move.
        /// </summary>
        public static WideGeoContourPartWithBearing Shift(WideGeoContourPartWithBearing part, double shiftLongDeg)
        {
            WideGeoContourPartWithBearing result = new WideGeoContourPartWithBearing();
            foreach (WideGeoPointWithBearing p in part.Points)
                result.Points.Add(WideGeoPointWithBearing.Shift(p, shiftLongDeg));
            return result;
        }
    }
}
