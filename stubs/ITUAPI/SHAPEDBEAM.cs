// Stand-in for the ITU shaped-beam library (ITUAPI.SHAPEDBEAM, not to be had): only the members ZendaDor
// calls. The gain of a beam at ground points (degrees) is interpolated from the notice's gain contours,
// read from a GIMS database (the default one, or those added with AddDB) or from a GXT file: seen from
// the satellite, between the nearest enclosing contour and the next higher contour (or the boresight),
// weighted by the angular distances to both. Formula beams (CF) use the APL pattern their ellipse names.
// Gains are relative to the beam's maximum. Convergence flag 0: gain found; 1: the point does not see
// the satellite; 2: the beam has no contours.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;

namespace ITUAPI
{
    public class SHAPEDBEAM : IDisposable
    {
        public enum Direction { Uplink = 1, Downlink = 2 }
        public enum Polarisation { Co, Cross }
        public enum Wanted { Wanted, Interferer }

        [Serializable]
        public class ShapedBeamException : Exception { public ShapedBeamException(string m) : base(m) { } }

        public string DefaultDatabase;
        readonly List<string> added = new List<string>();
        bool open;

        public SHAPEDBEAM() { }
        /// <param name="defaultDatabase">the default GIMS database file (Options.ITUGIMSDefaultDatabase)</param>
        public SHAPEDBEAM(string defaultDatabase) { DefaultDatabase = defaultDatabase; }

        public void Open() => open = true;
        public void Close() => open = false;
        public void Dispose() { Close(); added.Clear(); }

        public void AddDB(string path, string name) => added.Add(File.Exists(path) || string.IsNullOrEmpty(name) ? path : Path.Combine(path, name));
        public void RemoveDB(string path, string name) => added.Remove(File.Exists(path) || string.IsNullOrEmpty(name) ? path : Path.Combine(path, name));

        public void AntGainEx(int ntcId, string satName, string adm, string beam, Direction dir, Polarisation pol, string ntfRsn, Wanted wanted,
                              PointF[] points, ref float[] gain, ref int[] conv)
        {
            if (!open) throw new ShapedBeamException("The shaped beam library is not open.");
            GIMS.Contour_Data data = null;
            foreach (string db in added.Concat(new[] { DefaultDatabase }))
            {
                if (string.IsNullOrEmpty(db) || !File.Exists(db)) continue;
                using (var gims = new GIMS())
                {
                    try
                    {
                        gims.OpenFile(db);
                        data = gims.RetrieveCOData(ntcId, beam, (GIMS.Direction)dir, pol == Polarisation.Cross ? GIMS.Polarisation.Cross : GIMS.Polarisation.Co);
                        break;
                    }
                    catch (GIMS.GIMSException) { }
                }
            }
            if (data == null) throw new ShapedBeamException("No gain contours for notice " + ntcId + ", beam " + beam + ".");
            Gains(data, wanted, points, out gain, out conv);
        }

        public void AntGainGXT(string gxtFile, Wanted wanted, PointF[] points, ref float[] gain, ref int[] conv)
        {
            if (!open) throw new ShapedBeamException("The shaped beam library is not open.");
            object data;
            try { data = Gxt.Read(File.ReadAllText(gxtFile)); }
            catch (Exception ex) when (ex is IOException || ex is GIMS.GIMSException || ex is FormatException) { throw new ShapedBeamException(ex.Message); }
            if (!(data is GIMS.Contour_Data c)) throw new ShapedBeamException("'" + gxtFile + "' holds no gain contours.");
            Gains(c, wanted, points, out gain, out conv);
        }

        static void Gains(GIMS.Contour_Data data, Wanted wanted, PointF[] points, out float[] gain, out int[] conv)
        {
            gain = new float[points.Length];
            conv = new int[points.Length];
            var beam = new Beam(data);
            for (int i = 0; i < points.Length; i++)
            {
                conv[i] = beam.Gain(points[i], wanted, out double g);
                gain[i] = (float)g;
            }
        }

        /// <summary>A beam's contours and boresights as seen from its satellite.</summary>
        class Beam
        {
            readonly GIMS.Contour_Data data;
            readonly List<(float gain, List<Geo.Dir> pts)> contours = new List<(float, List<Geo.Dir>)>();
            readonly List<(float gain, Geo.Dir pos)> bores = new List<(float, Geo.Dir)>();
            readonly APL apl = new APL();

            public Beam(GIMS.Contour_Data d)
            {
                data = d;
                foreach (var c in d.cont ?? new GIMS.Elements.Contour[0])
                    if (c.pos != null && c.pos.Length > 2) contours.Add((c.gain, c.pos.Select(p => { Geo.View(d.sat_pos, p, out var v); return v; }).ToList()));
                foreach (var b in d.bore ?? new GIMS.Elements.BoreSite[0]) { Geo.View(d.sat_pos, b.pos, out var v); bores.Add((b.gain, v)); }
            }

            public int Gain(PointF pt, Wanted wanted, out double gain)
            {
                gain = 0;
                if (!Geo.View(data.sat_pos, pt, out var p)) return 1;
                if (data.typ == GIMS.contourType.CF && data.ellipse != null) return Formula(data.ellipse, p, wanted, out gain);
                if (contours.Count == 0) return 2;

                // the enclosing contour of highest gain, and the nearest higher level (a contour not enclosing, or a boresight)
                var inside = contours.Where(c => Inside(p, c.pts)).ToList();
                float low = inside.Count > 0 ? inside.Max(c => c.gain) : contours.Min(c => c.gain);
                if (inside.Count == 0) { gain = low; return 0; }
                double dLow = inside.Where(c => c.gain == low).Min(c => Edge(p, c.pts));
                var higher = contours.Where(c => c.gain > low && !Inside(p, c.pts)).ToList();
                double dHigh; float high;
                if (higher.Count > 0) { high = higher.Min(c => c.gain); dHigh = higher.Where(c => c.gain == high).Min(c => Edge(p, c.pts)); }
                else if (bores.Count > 0) { var b = bores.OrderBy(x => Geo.Angle(p, x.pos)).First(); high = b.gain; dHigh = Geo.Angle(p, b.pos); }
                else { gain = low; return 0; }
                gain = dLow + dHigh == 0 ? high : (dHigh * low + dLow * high) / (dLow + dHigh);
                return 0;
            }

            static bool Inside(Geo.Dir p, List<Geo.Dir> poly)
            {
                bool inside = false;
                for (int i = 0, j = poly.Count - 1; i < poly.Count; j = i++)
                    if ((poly[i].Y > p.Y) != (poly[j].Y > p.Y) && p.X < (poly[j].X - poly[i].X) * (p.Y - poly[i].Y) / (poly[j].Y - poly[i].Y) + poly[i].X) inside = !inside;
                return inside;
            }

            /// <summary>Angular distance (view plane, radians) from p to the contour's edge.</summary>
            static double Edge(Geo.Dir p, List<Geo.Dir> poly)
            {
                double best = double.MaxValue;
                for (int i = 0; i < poly.Count; i++)
                {
                    Geo.Dir a = poly[i], b = poly[(i + 1) % poly.Count];
                    double dx = b.X - a.X, dy = b.Y - a.Y, l = dx * dx + dy * dy;
                    double t = l == 0 ? 0 : Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / l));
                    best = Math.Min(best, Math.Sqrt(Math.Pow(p.X - a.X - t * dx, 2) + Math.Pow(p.Y - a.Y - t * dy, 2)));
                }
                return best;
            }

            int Formula(GIMS.Elements.Ellipse e, Geo.Dir p, Wanted wanted, out double gain)
            {
                gain = 0;
                if (!Geo.View(data.sat_pos, e.centre, out var c)) return 1;
                double off = Geo.Angle(c, p) + (wanted == Wanted.Wanted ? 1 : -1) * Math.Abs(e.pointing_error);
                var d = new APL.sInputData { Phi = Math.Max(off, 0), Phi0 = Geo.EllipseWidth(e, c, p) };
                if (e.beamlet != 0) d.Beamlet = e.beamlet;
                gain = apl.SpacePatternGain_CO(d, APL.GIMStoAPLPatternName(e.pattern_code), null) ?? 0;
                return 0;
            }
        }
    }
}
