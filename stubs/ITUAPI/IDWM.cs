// Stand-in for the ITU Digitized World Map library (ITUAPI.IDWM, not to be had): only the members
// ZendaDor calls, on a spherical earth and the small map file Data/idwm.txt (a few countries' borders,
// simplified; ITU regions from simplified boundary lines). Points are PointF(longitude, latitude) in
// radians, distances in km, elevations in degrees. Callers hold Lock/UnLock around the calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;

namespace ITUAPI
{
    public class IDWM
    {
        /// <summary>An open or closed line of a country border.</summary>
        [Serializable]
        public class LineSegment : IComparable<LineSegment>
        {
            public List<PointF> Points = new List<PointF>();
            public bool IsClosed => Points.Count > 2 && EqualPoints(Points[0], Points[Points.Count - 1]);
            public static bool EqualPoints(PointF a, PointF b) => Math.Abs(a.X - b.X) < 1e-6 && Math.Abs(a.Y - b.Y) < 1e-6;
            public LineSegment Clone() => new LineSegment { Points = new List<PointF>(Points) };
            public int CompareTo(LineSegment other) => Points.Count.CompareTo(other.Points.Count);
        }

        class Country { public string Code, Adm, Name; public List<List<PointF>> Polygons = new List<List<PointF>>(); }

        readonly Dictionary<string, Country> countries = new Dictionary<string, Country>(StringComparer.OrdinalIgnoreCase);
        const float D = (float)(Math.PI / 180);

        /// <summary>The map is idwm.txt beside this assembly (its original place when a runner shadow-copies it).</summary>
        public IDWM() : this(Path.Combine(Path.GetDirectoryName(new Uri(typeof(IDWM).Assembly.CodeBase).LocalPath), "idwm.txt")) { }

        /// <param name="mapFile">"COUNTRY code adm name" lines, each followed by its border's "lon lat" lines in degrees.</param>
        public IDWM(string mapFile)
        {
            List<PointF> poly = null;
            foreach (string raw in File.ReadAllLines(mapFile))
            {
                string line = raw.Trim();
                if (line.Length == 0 || line.StartsWith("#")) continue;
                string[] f = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (f[0] == "COUNTRY")
                {
                    if (!countries.TryGetValue(f[1], out Country c)) countries[f[1]] = c = new Country { Code = f[1], Adm = f[2], Name = string.Join(" ", f.Skip(3)) };
                    c.Polygons.Add(poly = new List<PointF>());
                }
                else poly.Add(new PointF(float.Parse(f[0], CultureInfo.InvariantCulture) * D, float.Parse(f[1], CultureInfo.InvariantCulture) * D));
            }
            foreach (var c in countries.Values)
                foreach (var p in c.Polygons) if (!LineSegment.EqualPoints(p[0], p[p.Count - 1])) p.Add(p[0]);
        }

        public void Lock() => Monitor.Enter(this);
        public void UnLock() { if (Monitor.IsEntered(this)) Monitor.Exit(this); }

        // windows (LL, UR) of the ITU regions, degrees
        static readonly Dictionary<string, RectangleF> RegionWindows = new Dictionary<string, RectangleF>
        {
            ["XR1"] = RectangleF.FromLTRB(-25, -90, 180, 90),
            ["XR2"] = RectangleF.FromLTRB(-170, -90, -25, 90),
            ["XR3"] = RectangleF.FromLTRB(60, -90, 180, 90),
        };

        public List<PointF> RetrieveCountryWindow(string code)
        {
            if (RegionWindows.TryGetValue(code, out RectangleF r)) return new List<PointF> { new PointF(r.Left * D, r.Top * D), new PointF(r.Right * D, r.Bottom * D) };
            if (!countries.TryGetValue(code, out Country c)) return new List<PointF>();
            return CalculateWindowForPoints(c.Polygons.SelectMany(p => p).ToList());
        }

        public List<LineSegment> RetrieveCountrySegments(string code)
        {
            if (RegionWindows.ContainsKey(code))
            {
                var w = RetrieveCountryWindow(code);
                return new List<LineSegment> { new LineSegment { Points = new List<PointF> { w[0], new PointF(w[1].X, w[0].Y), w[1], new PointF(w[0].X, w[1].Y), w[0] } } };
            }
            if (!countries.TryGetValue(code, out Country c)) return new List<LineSegment>();
            return c.Polygons.Select(p => new LineSegment { Points = new List<PointF>(p) }).ToList();
        }

        /// <summary>The segments with a point inside the window ptMin-ptMax.</summary>
        public List<LineSegment> RetrieveCountrySegments(string code, PointF ptMin, PointF ptMax) =>
            RetrieveCountrySegments(code).Where(s => s.Points.Any(p => p.X >= ptMin.X && p.X <= ptMax.X && p.Y >= ptMin.Y && p.Y <= ptMax.Y)).ToList();

        public string CountryCodeFromPoint(PointF pt)
        {
            foreach (var c in countries.Values)
                if (c.Polygons.Any(p => CalculatePointInsideContour(pt, p))) return c.Code;
            return "";
        }

        public string CountryCodeToAdministration(string code) => countries.TryGetValue(code ?? "", out Country c) ? c.Adm : "";

        /// <summary>ITU Region: 2 for the Americas (-170 to -25 degrees), 1 for Europe, Africa and northern Asia, 3 for the rest of Asia and the Pacific.</summary>
        public int RegionFromPoint(PointF pt)
        {
            double lon = Geo.Lng(pt.X / D), lat = pt.Y / D;
            if (lon >= -170 && lon < -25) return 2;
            if (lon >= -25 && lon < 60) return 1;
            return lat >= 40 && lon >= 60 ? 1 : 3;
        }

        public List<string> SpaceCountriesVisible(float satPos, float elevation) =>
            countries.Values.Where(c => c.Polygons.Any(p => p.Any(q => Geo.Elevation(satPos / D, q.X / D, q.Y / D) >= elevation))).Select(c => c.Code).OrderBy(s => s).ToList();

        /// <summary>Closed line of the ground points that see the satellite at the given elevation.</summary>
        public List<PointF> SpaceElevationContour(float satPos, float elevation, float unused)
        {
            double e = elevation * Math.PI / 180;
            double beta = Math.Acos(Geo.Re / Geo.Rgso * Math.Cos(e)) - e;
            var lst = new List<PointF>();
            for (int az = 0; az <= 360; az += 2) lst.Add(Geo.Destination(satPos, 0, beta, az * Math.PI / 180));
            return lst;
        }

        /// <summary>Footprint of an elliptical beam (major, minor: beamwidths in degrees; orientation in degrees from the equator).</summary>
        public List<PointF> SpaceEllipseContour(float satPos, PointF centre, float major, float minor, float orientation, int unused)
        {
            var lst = new List<PointF>();
            if (!Geo.View(satPos / D, new PointF(centre.X / D, centre.Y / D), out var c)) return lst;
            double o = orientation * Math.PI / 180;
            for (int t = 0; t <= 360; t += 5)
            {
                double a = t * Math.PI / 180, u = major / 2.0 * Math.Cos(a) * Math.PI / 180, v = minor / 2.0 * Math.Sin(a) * Math.PI / 180;
                if (Geo.Ground(satPos / D, c.X + u * Math.Cos(o) - v * Math.Sin(o), c.Y + u * Math.Sin(o) + v * Math.Cos(o), out PointF g)) lst.Add(g);
            }
            return lst;
        }

        /// <summary>Even-odd test, longitudes taken continuously along the contour so it may cross 180 degrees.</summary>
        public bool CalculatePointInsideContour(PointF pt, List<PointF> contour)
        {
            if (contour == null || contour.Count < 3) return false;
            var pts = Unwrap(contour);
            foreach (double shift in new[] { 0, 2 * Math.PI, -2 * Math.PI })
            {
                double x = pt.X + shift, y = pt.Y;
                bool inside = false;
                for (int i = 0, j = pts.Count - 1; i < pts.Count; j = i++)
                    if ((pts[i].Y > y) != (pts[j].Y > y) && x < (pts[j].X - pts[i].X) * (y - pts[i].Y) / (pts[j].Y - pts[i].Y) + pts[i].X) inside = !inside;
                if (inside) return true;
            }
            return false;
        }

        static List<PointF> Unwrap(List<PointF> pts)
        {
            var res = new List<PointF> { pts[0] };
            for (int i = 1; i < pts.Count; i++)
            {
                double x = pts[i].X, prev = res[i - 1].X;
                while (x - prev > Math.PI) x -= 2 * Math.PI;
                while (prev - x > Math.PI) x += 2 * Math.PI;
                res.Add(new PointF((float)x, pts[i].Y));
            }
            return res;
        }

        public float CalculateDistanceBetweenPoints(PointF a, PointF b)
        {
            double s = Math.Sin((b.Y - a.Y) / 2.0), t = Math.Sin((b.X - a.X) / 2.0);
            double h = s * s + Math.Cos(a.Y) * Math.Cos(b.Y) * t * t;
            return (float)(2 * Geo.Re * Math.Asin(Math.Min(1, Math.Sqrt(h))));
        }

        /// <summary>Points where the line crosses the contour's edges; True when there is at least one.</summary>
        public bool CalculateLineCross(List<PointF> line, List<PointF> contour, ref List<PointF> crossings)
        {
            crossings = new List<PointF>();
            for (int i = 0; i + 1 < line.Count; i++)
                for (int j = 0; j + 1 < contour.Count; j++)
                {
                    PointF a = line[i], b = line[i + 1], c = contour[j], d = contour[j + 1];
                    double den = (b.X - a.X) * (d.Y - c.Y) - (b.Y - a.Y) * (d.X - c.X);
                    if (den == 0) continue;
                    double r = ((c.X - a.X) * (d.Y - c.Y) - (c.Y - a.Y) * (d.X - c.X)) / den;
                    double s = ((c.X - a.X) * (b.Y - a.Y) - (c.Y - a.Y) * (b.X - a.X)) / den;
                    if (r >= 0 && r <= 1 && s >= 0 && s <= 1) crossings.Add(new PointF((float)(a.X + r * (b.X - a.X)), (float)(a.Y + r * (b.Y - a.Y))));
                }
            return crossings.Count > 0;
        }

        /// <summary>Lower-left and upper-right corners of the points' window.</summary>
        public List<PointF> CalculateWindowForPoints(List<PointF> pts)
        {
            if (pts == null || pts.Count == 0) return new List<PointF>();
            return new List<PointF> { new PointF(pts.Min(p => p.X), pts.Min(p => p.Y)), new PointF(pts.Max(p => p.X), pts.Max(p => p.Y)) };
        }

        /// <summary>n points evenly spaced from a to b, both included.</summary>
        public List<PointF> CalculateCoordinateLine(PointF a, PointF b, int n)
        {
            var lst = new List<PointF>();
            if (n < 2) { lst.Add(a); return lst; }
            for (int i = 0; i < n; i++) lst.Add(new PointF(a.X + (b.X - a.X) * i / (n - 1), a.Y + (b.Y - a.Y) * i / (n - 1)));
            return lst;
        }

        /// <summary>Countries a service area region names ("IDWM:code", an ITU region, or drawn polygon with their border inside).</summary>
        internal IEnumerable<string> CountriesOfRegion(GIMS.Elements.ServiceArea_Region r)
        {
            string code = null;
            if (r.DefinedByIDWMCode(ref code))
            {
                if (RegionWindows.ContainsKey(code))
                {
                    int n = int.Parse(code.Substring(2));
                    return countries.Values.Where(c => c.Polygons.Any(p => p.Any(q => RegionFromPoint(q) == n))).Select(c => c.Code);
                }
                return countries.ContainsKey(code) ? new[] { countries[code].Code } : new string[0];
            }
            if (r.pos == null || r.pos.Length == 0) return new string[0];
            var poly = r.pos.Select(p => new PointF(p.X * D, p.Y * D)).ToList();
            if (r.Discrete) { string c = CountryCodeFromPoint(poly[0]); return c == "" ? new string[0] : new[] { c }; }
            return countries.Values.Where(c => c.Polygons.Any(p => p.Any(q => CalculatePointInsideContour(q, poly)) || poly.Any(q => CalculatePointInsideContour(q, p)))).Select(c => c.Code);
        }
    }

    /// <summary>Geometry on a spherical earth and the geostationary orbit; degrees unless said.</summary>
    static class Geo
    {
        public const double Re = 6378.14, Rgso = 42164.2;

        public static float Lng(double lng)
        {
            lng %= 360;
            if (lng > 180) lng -= 360;
            if (lng <= -180) lng += 360;
            return (float)lng;
        }

        static double[] Vec(double lonDeg, double latDeg, double r)
        {
            double lo = lonDeg * Math.PI / 180, la = latDeg * Math.PI / 180;
            return new[] { r * Math.Cos(la) * Math.Cos(lo), r * Math.Cos(la) * Math.Sin(lo), r * Math.Sin(la) };
        }

        static double Dot(double[] a, double[] b) => a[0] * b[0] + a[1] * b[1] + a[2] * b[2];

        /// <summary>Direction from the satellite, as angles (radians) east (X) and north (Y) of the nadir.</summary>
        public struct Dir { public double X, Y; public double[] U; }

        static Dir Direction(double satLng, double[] target)
        {
            double[] s = Vec(satLng, 0, Rgso), v = { target[0] - s[0], target[1] - s[1], target[2] - s[2] };
            double n = Math.Sqrt(Dot(v, v));
            double[] u = { v[0] / n, v[1] / n, v[2] / n };
            double sl = satLng * Math.PI / 180;
            double[] nadir = { -Math.Cos(sl), -Math.Sin(sl), 0 }, east = { -Math.Sin(sl), Math.Cos(sl), 0 };
            return new Dir { X = Math.Atan2(Dot(u, east), Dot(u, nadir)), Y = Math.Atan2(u[2], Dot(u, nadir)), U = u };
        }

        /// <summary>View of a ground point (degrees) from the satellite; False when the earth hides it.</summary>
        public static bool View(double satLng, PointF ground, out Dir dir)
        {
            double[] g = Vec(ground.X, ground.Y, Re), s = Vec(satLng, 0, Rgso);
            dir = Direction(satLng, g);
            return Dot(g, new[] { s[0] - g[0], s[1] - g[1], s[2] - g[2] }) > 0;
        }

        public static Dir ViewOfGso(double satLng, double lng) => Direction(satLng, Vec(lng, 0, Rgso));

        public static double Angle(Dir a, Dir b) => Math.Acos(Math.Max(-1, Math.Min(1, Dot(a.U, b.U)))) * 180 / Math.PI;

        /// <summary>Beamwidth (degrees) of an ellipse along the direction from its centre c to t.</summary>
        public static double EllipseWidth(GIMS.Elements.Ellipse e, Dir c, Dir t)
        {
            double theta = e.orientation * Math.PI / 180 - Math.Atan2(t.Y - c.Y, t.X - c.X);
            double a = e.major, b = e.minor;
            return a * b / Math.Sqrt(Math.Pow(b * Math.Cos(theta), 2) + Math.Pow(a * Math.Sin(theta), 2));
        }

        /// <summary>Ground point (radians) seen from the satellite along view angles x, y (radians); False off the earth.</summary>
        public static bool Ground(double satLng, double x, double y, out PointF ground)
        {
            ground = PointF.Empty;
            double sl = satLng * Math.PI / 180;
            double[] nadir = { -Math.Cos(sl), -Math.Sin(sl), 0 }, east = { -Math.Sin(sl), Math.Cos(sl), 0 };
            // direction with tan(x) east and tan(y) north per unit nadir
            double[] d = { nadir[0] + Math.Tan(x) * east[0], nadir[1] + Math.Tan(x) * east[1], Math.Tan(y) };
            double n = Math.Sqrt(Dot(d, d));
            d = new[] { d[0] / n, d[1] / n, d[2] / n };
            double[] s = Vec(satLng, 0, Rgso);
            double b = Dot(s, d), c = Dot(s, s) - Re * Re, disc = b * b - c;
            if (disc < 0) return false;
            double k = -b - Math.Sqrt(disc);
            double[] p = { s[0] + k * d[0], s[1] + k * d[1], s[2] + k * d[2] };
            ground = new PointF((float)Math.Atan2(p[1], p[0]), (float)Math.Asin(p[2] / Re));
            return true;
        }

        /// <summary>Elevation (degrees) of the satellite seen from a ground point.</summary>
        public static double Elevation(double satLng, double lon, double lat)
        {
            double[] g = Vec(lon, lat, Re), s = Vec(satLng, 0, Rgso), v = { s[0] - g[0], s[1] - g[1], s[2] - g[2] };
            return Math.Asin(Dot(g, v) / (Re * Math.Sqrt(Dot(v, v)))) * 180 / Math.PI;
        }

        /// <summary>Point (radians) at central angle beta (radians) from lon, lat (radians) along azimuth az (radians).</summary>
        public static PointF Destination(double lon, double lat, double beta, double az)
        {
            double la = Math.Asin(Math.Sin(lat) * Math.Cos(beta) + Math.Cos(lat) * Math.Sin(beta) * Math.Cos(az));
            double lo = lon + Math.Atan2(Math.Sin(az) * Math.Sin(beta) * Math.Cos(lat), Math.Cos(beta) - Math.Sin(lat) * Math.Sin(la));
            return new PointF(Lng(lo * 180 / Math.PI) * (float)(Math.PI / 180), (float)la);
        }
    }
}
