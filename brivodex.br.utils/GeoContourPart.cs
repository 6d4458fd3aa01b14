/*
 * A single ring of plain GeoPoints. It can be empty, converted from a wide part by reading X and Y
 * as degrees, or produced by Shift as a new part with every point moved.
 */
namespace brivodex.br.utils
{
    using System;
    using System.Collections.Generic;

    public class GeoContourPart
    {
        public List<GeoPoint> Points { get; set; }

        public GeoContourPart()
        {
            Points = new List<GeoPoint>();
        }

        public GeoContourPart(WideGeoContourPartSansBearing part)
        {
            Points = new List<GeoPoint>(part.Points.Count);

            foreach (var p in part.Points)
            {
                Points.Add(GeoPoint.FromDegrees(p.X, p.Y));
            }
        }

        public static GeoContourPart Shift(GeoContourPart part, double longitudeShiftDeg)
        {
            return Shift(part, longitudeShiftDeg, 0.0);
        }

        public static GeoContourPart Shift(GeoContourPart part, double longitudeShiftDeg, double latitudeShiftDeg)
        {
            var part2 = new GeoContourPart();
            part2.Points = new List<GeoPoint>(part.Points.Count);
            foreach (var p in part.Points)
            {
                // The longitude wraps only once. For example, 170 shifted by 20 gives 190, which
                // becomes -170. A result lands in [-180,180) only when longitude plus shift lies
                // in [-540,540). Latitude is added with no wrap or clamp.
                var lon = p.LongitudeAsDegrees + longitudeShiftDeg;
                if (lon < -180.0)
                    lon += 360.0;
                else if (lon >= 180.0)
                    lon -= 360.0;
                part2.Points.Add(GeoPoint.FromDegrees(lon, p.LatitudeAsDegrees + latitudeShiftDeg));
            }

            return part2;
        }
    }
}
