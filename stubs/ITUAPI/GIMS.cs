// Stand-in for the ITU's GIMS library (ITUAPI.GIMS, not to be had): only the members ZendaDor calls.
// A GIMS database here is a SQLite file (the program's .mdb files run on SQLite) with the tables that
// Data/gims_sample.sql creates: notice, diagram, diag_point, diag_ellipse. GXT text is this stand-in's
// own plain line format (see Gxt). Showing a diagram in the ITU's viewer program is not rebuilt.
// Longitudes and latitudes in degrees, gains in dB.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Mono.Data.Sqlite;

namespace ITUAPI
{
    public class GIMS : IDisposable
    {
        public enum Direction
        {
            Uplink = 1, Downlink = 2
        }
        public enum Polarisation { Co, Cross, DoubleLinearPolarisation }
        public enum DiagramType { CO_DIAG, GSO_DIAG, SA_DIAG, HorizontalGain }
        public enum contourType { CO, CF, CA, CB }

        [Serializable]
        public class GIMSException : Exception { public GIMSException(string m) : base(m) { } }
        [Serializable]
        public class GIMSDatabaseException : GIMSException { public GIMSDatabaseException(string m) : base(m) { } }

        /// <summary>Database that a beam's diagrams come from: the default GIMS database, or a file.</summary>
        [Serializable]
        public class GIMSDB
        {
            public enum enumDataSource { Local, CustomGIMSDB, WebService, LOADING }
            public enumDataSource dataSource = enumDataSource.Local;
            public string Path = "", Name = "";

            public GIMSDB() { }
            public GIMSDB(enumDataSource source) { dataSource = source; }
            public GIMSDB(string path) : this(System.IO.Path.GetFileNameWithoutExtension(path), path) { }
            public GIMSDB(string name, string path) { dataSource = enumDataSource.CustomGIMSDB; Name = name; Path = path; }

            public void Open(GIMS gims)
            {
                if (dataSource == enumDataSource.CustomGIMSDB) gims.OpenPrivateDB(Name, Path); else gims.OpenDefaultDB();
            }

            public GIMSDB Clone() => (GIMSDB)MemberwiseClone();
            public override bool Equals(object obj) => obj is GIMSDB o && o.dataSource == dataSource && o.Path == Path && o.Name == Name;
            public override int GetHashCode() => (Path ?? "").GetHashCode();
            public override string ToString() => dataSource == enumDataSource.CustomGIMSDB ? Name : "GIMS " + dataSource;
        }

        public static class Elements
        {
            [Serializable]
            public class Contour { public float gain; public PointF[] pos; }

            [Serializable]
            public class BoreSite
            {
                public float gain; public PointF pos;
                public BoreSite() { }
                public BoreSite(float gain, PointF pos) { this.gain = gain; this.pos = pos; }
            }

            [Serializable]
            public class Ellipse
            {
                public PointF centre;
                public float major, minor, orientation, beamlet, pointing_error, rotation_error;
                public string pattern_code = "";
                public Ellipse Clone() => (Ellipse)MemberwiseClone();
                public override bool Equals(object obj) => obj is Ellipse e && e.centre == centre && e.major == major && e.minor == minor && e.orientation == orientation
                    && e.beamlet == beamlet && e.pointing_error == pointing_error && e.rotation_error == rotation_error && e.pattern_code == pattern_code;
                public override int GetHashCode() => centre.GetHashCode();
            }

            /// <summary>A point of the GSO arc; points are known (Equals, sorting) by their longitude.</summary>
            [Serializable]
            public class GSO_Point : IComparable<GSO_Point>
            {
                public float lng, gain;
                public GSO_Point(float lng, float gain) { this.lng = lng; this.gain = gain; }
                public override bool Equals(object obj) => obj is GSO_Point p && p.lng == lng;
                public override int GetHashCode() => lng.GetHashCode();
                public int CompareTo(GSO_Point other) => lng.CompareTo(other.lng);
            }

            /// <summary>A service area region: a polygon, a discrete point, or a country or ITU region of the
            /// world map when its name is "IDWM:code" (pos then holds nothing or its window, LL and UR).</summary>
            [Serializable]
            public class ServiceArea_Region
            {
                public string Name = "";
                public PointF[] pos;
                public bool Discrete;
                [NonSerialized] public List<IDWM.LineSegment> cachedCountryCodeSegments;
                [NonSerialized] public List<List<PointF>> cachedClosedCountrySegments;
                [NonSerialized] public List<List<PointF>> cachedPointsToDraw;

                public bool DefinedByIDWMCode(ref string code)
                {
                    if (Name == null || !Name.StartsWith("IDWM:", StringComparison.OrdinalIgnoreCase)) return false;
                    code = Name.Substring(5).Trim();
                    return true;
                }

                public bool IsWindowDefined { get { string c = null; return DefinedByIDWMCode(ref c) && pos != null && pos.Length == 2; } }

                public void ClearCache() { cachedCountryCodeSegments = null; cachedClosedCountrySegments = null; cachedPointsToDraw = null; }

                public ServiceArea_Region Clone() => new ServiceArea_Region { Name = Name, Discrete = Discrete, pos = (PointF[])pos?.Clone() };
            }
        }

        public class Diagrams
        {
            public bool GSO, GainContour;
            public List<ServiceAreaHeader> ServiceAreas = new List<ServiceAreaHeader>();
        }

        [Serializable]
        public class ServiceAreaHeader
        {
            public string Name = "", Number = "";
            public override bool Equals(object obj) => obj is ServiceAreaHeader h && h.Name == Name && h.Number == Number;
            public override int GetHashCode() => (Number ?? "").GetHashCode();
        }

        [Serializable]
        public class Contour_Data
        {
            public float sat_pos;
            public contourType typ = contourType.CO;
            public Elements.Contour[] cont;
            public Elements.BoreSite[] bore;
            public Elements.Ellipse ellipse;
            public Elements.Ellipse[] ellipses;

            public void ClearData() { cont = null; bore = null; ellipse = null; ellipses = null; }
            public void AddContour(Elements.Contour c) => cont = Append(cont, c);
            public void AddBore(Elements.BoreSite b) => bore = Append(bore, b);

            public Contour_Data Clone() => new Contour_Data
            {
                sat_pos = sat_pos, typ = typ, ellipse = ellipse?.Clone(), ellipses = ellipses?.Select(e => e.Clone()).ToArray(),
                cont = cont?.Select(c => new Elements.Contour { gain = c.gain, pos = (PointF[])c.pos?.Clone() }).ToArray(),
                bore = bore?.Select(b => new Elements.BoreSite(b.gain, b.pos)).ToArray()
            };

            public override bool Equals(object obj) => obj is Contour_Data d && Gxt.Write(0, "", "", "", "", Direction.Downlink, Polarisation.Co, d) == Gxt.Write(0, "", "", "", "", Direction.Downlink, Polarisation.Co, this);
            public override int GetHashCode() => sat_pos.GetHashCode();
        }

        [Serializable]
        public class GSO_Data
        {
            public float sat_pos;
            public Elements.GSO_Point[] points;

            /// <summary>Longitudes (X to Y, eastwards) of the arc that the Earth hides from a satellite at orbPos.</summary>
            public static PointF ObscuredZone(float orbPos)
            {
                float half = (float)Math.Round(2 * Math.Acos(Geo.Re / Geo.Rgso) * 180 / Math.PI, 1);
                return new PointF(Geo.Lng(orbPos + half), Geo.Lng(orbPos - half));
            }

            public static bool InObscuredZone(float orbPos, float lng)
            {
                PointF z = ObscuredZone(orbPos);
                float from = Geo.Lng(lng - z.X);
                return from > 0 && from < Geo.Lng(z.Y - z.X + 360) && Math.Abs(Geo.Lng(lng - orbPos)) > 90;
            }

            public PointF? ObscuredZone() => ObscuredZone(sat_pos);
            public bool InObscuredZone(float lng) => InObscuredZone(sat_pos, lng);

            /// <summary>Gain at a longitude of the arc, linear between the nearest points; Nothing in the obscured zone or off the data.</summary>
            public float? Interpolate(float lng)
            {
                if (points == null || points.Length == 0 || InObscuredZone(lng)) return null;
                var pts = points.OrderBy(p => p.lng).ToArray();
                lng = Geo.Lng(lng);
                for (int i = 0; i < pts.Length; i++)
                {
                    if (pts[i].lng == lng) return pts[i].gain;
                    if (i > 0 && pts[i - 1].lng < lng && lng < pts[i].lng)
                        return pts[i - 1].gain + (pts[i].gain - pts[i - 1].gain) * (lng - pts[i - 1].lng) / (pts[i].lng - pts[i - 1].lng);
                }
                return null;
            }

            public void MoveOrbitalLocation(float newPos)
            {
                if (points != null)
                    points = points.Select(p => new Elements.GSO_Point(Geo.Lng(p.lng - sat_pos + newPos), p.gain)).OrderBy(p => p.lng).ToArray();
                sat_pos = newPos;
            }

            public void PopulateDataWithResults(float orbPos, List<Elements.GSO_Point> lst)
            {
                sat_pos = orbPos;
                points = lst.OrderBy(p => p.lng).ToArray();
            }

            /// <summary>One gain towards every visible degree of the arc and the edges of the obscured zone.</summary>
            public void GenerateFromSimple(float orbPos, float gain)
            {
                sat_pos = orbPos;
                PointF z = ObscuredZone(orbPos);
                points = Enumerable.Range(-180, 360).Select(l => (float)l).Where(l => !InObscuredZone(orbPos, l)).Concat(new[] { z.X, z.Y })
                    .Distinct().OrderBy(l => l).Select(l => new Elements.GSO_Point(l, gain)).ToArray();
            }

            public void GenerateFromEllipse(float orbPos, Elements.Ellipse e, float maxGain, bool coPolar) => GenerateFromEllipses(orbPos, new[] { e }, maxGain, coPolar);

            /// <summary>Gain towards each degree of the visible arc from elliptical beams, with the APL pattern the ellipse names.</summary>
            public void GenerateFromEllipses(float orbPos, Elements.Ellipse[] lst, float maxGain, bool coPolar)
            {
                sat_pos = orbPos;
                var apl = new APL();
                var res = new List<Elements.GSO_Point>();
                for (int lng = -180; lng < 180; lng++)
                {
                    if (lng == Math.Round(orbPos) || InObscuredZone(orbPos, lng)) continue;
                    float? best = null;
                    foreach (var e in lst)
                    {
                        var to = Geo.ViewOfGso(orbPos, lng);
                        if (!Geo.View(orbPos, e.centre, out var c)) continue;
                        double off = Geo.Angle(c, to), bw = Geo.EllipseWidth(e, c, to);
                        var d = new APL.sInputData { Phi = off, Phi0 = bw, GainMax = maxGain };
                        if (e.beamlet != 0) d.Beamlet = e.beamlet;
                        string name = APL.GIMStoAPLPatternName(e.pattern_code);
                        double? g = coPolar ? apl.SpacePatternGain_CO(d, name, null) : apl.SpacePatternGain_X(d, name, null);
                        if (g.HasValue && (!best.HasValue || g.Value > best)) best = (float)g.Value;
                    }
                    if (best.HasValue) res.Add(new Elements.GSO_Point(lng, best.Value));
                }
                points = res.ToArray();
            }

            public GSO_Data Clone() => new GSO_Data { sat_pos = sat_pos, points = points?.Select(p => new Elements.GSO_Point(p.lng, p.gain)).ToArray() };

            public override bool Equals(object obj) => obj is GSO_Data d && d.sat_pos == sat_pos && (d.points ?? new Elements.GSO_Point[0]).Length == (points ?? new Elements.GSO_Point[0]).Length
                && (points == null || points.Zip(d.points, (a, b) => a.lng == b.lng && a.gain == b.gain).All(x => x));
            public override int GetHashCode() => sat_pos.GetHashCode();
        }

        [Serializable]
        public class ServiceArea_Data
        {
            public float sat_pos;
            public string Name = "", Number = "";
            public Elements.ServiceArea_Region[] regions, ex_regions;

            public List<string> RegionNames() => (regions ?? new Elements.ServiceArea_Region[0]).Select(r => r.Name).ToList();
            public List<string> ExRegionNames() => (ex_regions ?? new Elements.ServiceArea_Region[0]).Select(r => r.Name).ToList();
            public void AddRegion(Elements.ServiceArea_Region r) => regions = Append(regions, r);

            public ServiceArea_Data Clone() => new ServiceArea_Data
            {
                sat_pos = sat_pos, Name = Name, Number = Number,
                regions = regions?.Select(r => r.Clone()).ToArray(), ex_regions = ex_regions?.Select(r => r.Clone()).ToArray()
            };

            /// <summary>Codes of the countries named by the regions or with border inside a drawn region, less the excluded ones.</summary>
            public List<string> CountriesInside(IDWM idwm)
            {
                var result = new List<string>();
                foreach (var r in regions ?? new Elements.ServiceArea_Region[0])
                    foreach (string c in idwm.CountriesOfRegion(r)) if (!result.Contains(c)) result.Add(c);
                foreach (var r in ex_regions ?? new Elements.ServiceArea_Region[0])
                {
                    string code = null;
                    if (r.DefinedByIDWMCode(ref code) && !r.IsWindowDefined) foreach (string c in idwm.CountriesOfRegion(r)) result.Remove(c);
                }
                result.Sort();
                return result;
            }
        }

        static T[] Append<T>(T[] arr, T item) => (arr ?? new T[0]).Concat(new[] { item }).ToArray();

        // ---------------------------------------------------------------- the database
        public string DefaultDatabase;
        SqliteConnection conn;

        public GIMS() { }
        /// <param name="defaultDatabase">the default GIMS database file (Options.ITUGIMSDefaultDatabase)</param>
        public GIMS(string defaultDatabase) { DefaultDatabase = defaultDatabase; }

        public void Open() { }
        public void Close() { conn?.Dispose(); conn = null; }
        public void Dispose() => Close();

        public void OpenDefaultDB() => OpenFile(DefaultDatabase);
        public void OpenPrivateDB(string name, string path) => OpenFile(File.Exists(path) || string.IsNullOrEmpty(name) ? path : System.IO.Path.Combine(path, name));

        /// <summary>Opens the database at path, or one the user picks when path is empty; False when none is picked.</summary>
        public bool OpenDBByContainer(ref string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                using (var dlg = new System.Windows.Forms.OpenFileDialog { Filter = "GIMS database (*.mdb)|*.mdb|All files (*.*)|*.*", Title = "Open GIMS Database" })
                {
                    if (dlg.ShowDialog() != System.Windows.Forms.DialogResult.OK) return false;
                    path = dlg.FileName;
                }
            }
            OpenFile(path);
            return true;
        }

        internal void OpenFile(string path)
        {
            Close();
            if (string.IsNullOrEmpty(path) || !File.Exists(path)) throw new GIMSDatabaseException("GIMS database '" + path + "' not found.");
            try
            {
                conn = new SqliteConnection("Data Source=" + path + ";Read Only=True");
                conn.Open();
                using (var cmd = new SqliteCommand("SELECT COUNT(*) FROM diagram", conn)) cmd.ExecuteScalar();
            }
            catch (SqliteException ex)
            {
                Close();
                throw new GIMSDatabaseException("'" + path + "' is not a GIMS database: " + ex.Message);
            }
        }

        List<object[]> Query(string sql, params object[] args)
        {
            if (conn == null) throw new GIMSException("No GIMS database is open.");
            using (var cmd = new SqliteCommand(sql, conn))
            {
                for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@p" + i, args[i]);
                var rows = new List<object[]>();
                using (var rd = cmd.ExecuteReader())
                    while (rd.Read()) { var r = new object[rd.FieldCount]; rd.GetValues(r); rows.Add(r); }
                return rows;
            }
        }

        static string Dir(Direction d) => d == Direction.Uplink ? "U" : "D";
        static string Pol(Polarisation p) => p == Polarisation.Cross ? "CR" : "CO";
        static float F(object o) => Convert.ToSingle(o, CultureInfo.InvariantCulture);

        const string DiagSql = "SELECT diag_id, diag_type, contour_type, sat_pos, sa_no, sa_name FROM diagram WHERE ntc_id = @p0 AND beam = @p1 AND direction = @p2";

        List<object[]> DiagramRows(int ntcId, string beam, Direction dir, Polarisation pol)
        {
            if (pol == Polarisation.DoubleLinearPolarisation) return Query(DiagSql + " ORDER BY polar", ntcId, beam, Dir(dir));
            return Query(DiagSql + " AND polar = @p3", ntcId, beam, Dir(dir), Pol(pol));
        }

        object[] Diagram(int ntcId, string beam, Direction dir, Polarisation pol, string type, string saNumber = null)
        {
            var row = DiagramRows(ntcId, beam, dir, pol).FirstOrDefault(r => (string)r[1] == type && (saNumber == null || Convert.ToString(r[4]) == saNumber));
            if (row == null) throw new GIMSException("No " + type + " diagram for notice " + ntcId + ", beam " + beam + ".");
            return row;
        }

        public Diagrams RetrieveDiagrams(int ntcId, string beam, Direction dir, Polarisation pol)
        {
            var d = new Diagrams();
            foreach (var r in DiagramRows(ntcId, beam, dir, pol))
            {
                switch ((string)r[1])
                {
                    case "GSO": d.GSO = true; break;
                    case "CO": d.GainContour = true; break;
                    case "SA": d.ServiceAreas.Add(new ServiceAreaHeader { Number = Convert.ToString(r[4]), Name = Convert.ToString(r[5]) }); break;
                }
            }
            return d;
        }

        public List<Polarisation> RetrievePolarisation(int ntcId, string beam, Direction dir) =>
            Query("SELECT DISTINCT polar FROM diagram WHERE ntc_id = @p0 AND beam = @p1 AND direction = @p2", ntcId, beam, Dir(dir))
                .Select(r => (string)r[0] == "CR" ? Polarisation.Cross : Polarisation.Co).ToList();

        List<object[]> Points(object diagId, string part) =>
            Query("SELECT part_no, part_name, lng, lat, gain FROM diag_point WHERE diag_id = @p0 AND part = @p1 ORDER BY part_no, seq", diagId, part);

        public Contour_Data RetrieveCOData(int ntcId, string beam, Direction dir, Polarisation pol)
        {
            var row = Diagram(ntcId, beam, dir, pol, "CO");
            var data = new Contour_Data { sat_pos = F(row[3]), typ = (contourType)Enum.Parse(typeof(contourType), Convert.ToString(row[2])) };
            foreach (var p in Points(row[0], "BORE")) data.AddBore(new Elements.BoreSite(F(p[4]), new PointF(F(p[2]), F(p[3]))));
            foreach (var g in Points(row[0], "CONT").GroupBy(p => Convert.ToInt32(p[0])))
                data.AddContour(new Elements.Contour { gain = F(g.First()[4]), pos = g.Select(p => new PointF(F(p[2]), F(p[3]))).ToArray() });
            var ells = Query("SELECT lng, lat, major, minor, orient, pattern, beamlet, pnt_err, rot_err FROM diag_ellipse WHERE diag_id = @p0 ORDER BY seq", row[0])
                .Select(e => new Elements.Ellipse
                {
                    centre = new PointF(F(e[0]), F(e[1])), major = F(e[2]), minor = F(e[3]), orientation = F(e[4]), pattern_code = Convert.ToString(e[5]),
                    beamlet = F(e[6]), pointing_error = F(e[7]), rotation_error = F(e[8])
                }).ToArray();
            if (data.typ == contourType.CF && ells.Length > 0) data.ellipse = ells[0];
            else if (ells.Length > 0) data.ellipses = ells;
            return data;
        }

        public GSO_Data RetrieveGSOData(int ntcId, string beam, Direction dir, Polarisation pol)
        {
            var row = Diagram(ntcId, beam, dir, pol, "GSO");
            return new GSO_Data { sat_pos = F(row[3]), points = Points(row[0], "GSO").Select(p => new Elements.GSO_Point(F(p[2]), F(p[4]))).OrderBy(p => p.lng).ToArray() };
        }

        public GSO_Data RetrieveGSOData(string gxtFile)
        {
            return Gxt.Read(File.ReadAllText(gxtFile)) as GSO_Data ?? throw new GIMSException("'" + gxtFile + "' holds no AG/GSO diagram.");
        }

        public ServiceArea_Data RetrieveSAData(int ntcId, string beam, Direction dir, Polarisation pol, ServiceAreaHeader header)
        {
            var row = Diagram(ntcId, beam, dir, pol, "SA", header?.Number);
            var sa = new ServiceArea_Data { sat_pos = F(row[3]), Number = Convert.ToString(row[4]), Name = Convert.ToString(row[5]) };
            foreach (string part in new[] { "SA", "EXSA", "SAPT" })
                foreach (var g in Points(row[0], part).GroupBy(p => Convert.ToInt32(p[0])))
                {
                    var r = new Elements.ServiceArea_Region { Name = Convert.ToString(g.First()[1]), Discrete = part == "SAPT" };
                    var pts = g.Where(p => p[2] != DBNull.Value).Select(p => new PointF(F(p[2]), F(p[3]))).ToArray();
                    r.pos = pts.Length > 0 ? pts : null;
                    if (part == "EXSA") sa.ex_regions = Append(sa.ex_regions, r); else sa.regions = Append(sa.regions, r);
                }
            return sa;
        }

        public float? RetrieveSatellitePosition(int ntcId, string beam, Direction dir, Polarisation pol, string saNumber, DiagramType type)
        {
            string t = type == DiagramType.GSO_DIAG ? "GSO" : type == DiagramType.SA_DIAG ? "SA" : "CO";
            var row = DiagramRows(ntcId, beam, dir, pol).FirstOrDefault(r => (string)r[1] == t && (string.IsNullOrEmpty(saNumber) || Convert.ToString(r[4]) == saNumber));
            return row == null ? (float?)null : F(row[3]);
        }

        /// <summary>Without a notice: the network names. With one: "&lt;network&gt;&lt;reason&gt;" of that notice.</summary>
        public List<string> RetrieveNetworkNames(int? ntcId = null)
        {
            if (ntcId == null) return Query("SELECT DISTINCT sat_name FROM notice ORDER BY sat_name").Select(r => Convert.ToString(r[0])).ToList();
            return Query("SELECT sat_name, ntf_rsn FROM notice WHERE ntc_id = @p0", ntcId.Value).Select(r => "<" + r[0] + "><" + r[1] + ">").ToList();
        }

        /// <summary>"&lt;notice id&gt;&lt;reason&gt;&lt;administration&gt;" of each notice of a network.</summary>
        public List<string> RetrieveNetworkIDNtfRsnAdm(string networkName) =>
            Query("SELECT ntc_id, ntf_rsn, adm FROM notice WHERE sat_name = @p0 ORDER BY ntc_id", networkName).Select(r => "<" + r[0] + "><" + r[1] + "><" + r[2] + ">").ToList();

        /// <summary>"beam&lt;E or R/polarisation" of each beam of a notice (E: the space station emits).</summary>
        public List<string> RetrieveBeamDirectionPol(int ntcId) =>
            Query("SELECT DISTINCT beam, direction, polar FROM diagram WHERE ntc_id = @p0 ORDER BY beam, direction", ntcId)
                .Select(r => r[0] + "<" + ((string)r[1] == "U" ? "R" : "E") + "/" + r[2]).ToList();

        public string ConstructGXT(int ntcId, string adm, string satName, string ntfRsn, string beam, Direction dir, Polarisation pol, object data, object err = null) =>
            Gxt.Write(ntcId, adm, satName, ntfRsn, beam, dir, pol, data);

        public void DiagExport(int ntcId, string adm, string satName, string ntfRsn, string beam, Direction dir, Polarisation pol, object err, DiagramType type, string fileName)
        {
            object data;
            if (type == DiagramType.GSO_DIAG) data = RetrieveGSOData(ntcId, beam, dir, pol);
            else if (type == DiagramType.SA_DIAG) data = RetrieveSAData(ntcId, beam, dir, pol, null);
            else data = RetrieveCOData(ntcId, beam, dir, pol);
            File.WriteAllText(fileName, Gxt.Write(ntcId, adm, satName, ntfRsn, beam, dir, pol, data));
        }

        /// <summary>Plain stand-in: the ITU's diagram viewer program is not here.</summary>
        public void ShowDiagram(int ntcId, string beam, Direction dir, Polarisation pol, object err, DiagramType type)
        {
            string t = type == DiagramType.GSO_DIAG ? "GSO" : type == DiagramType.SA_DIAG ? "SA" : "CO";
            Diagram(ntcId, beam, dir, pol, t);
            throw new GIMSException("The GIMS diagram viewer is not installed.");
        }

    }

    /// <summary>GXT text of this stand-in: one keyword line per item, invariant numbers.</summary>
    static class Gxt
    {
        static string N(float f) => f.ToString("R", CultureInfo.InvariantCulture);
        static float P(string s) => float.Parse(s, CultureInfo.InvariantCulture);
        static string Pt(PointF p) => N(p.X) + " " + N(p.Y);

        public static string Write(int ntcId, string adm, string satName, string ntfRsn, string beam, GIMS.Direction dir, GIMS.Polarisation pol, object data)
        {
            var sb = new StringBuilder();
            sb.AppendLine("GXT 1");
            sb.AppendLine("NOTICE " + ntcId); sb.AppendLine("ADM " + adm); sb.AppendLine("SAT " + satName); sb.AppendLine("RSN " + ntfRsn);
            sb.AppendLine("BEAM " + beam); sb.AppendLine("DIR " + (dir == GIMS.Direction.Uplink ? "U" : "D")); sb.AppendLine("POL " + (pol == GIMS.Polarisation.Cross ? "CR" : "CO"));
            switch (data)
            {
                case GIMS.Contour_Data c:
                    sb.AppendLine("SATPOS " + N(c.sat_pos)); sb.AppendLine("TYPE " + c.typ);
                    foreach (var b in c.bore ?? new GIMS.Elements.BoreSite[0]) sb.AppendLine("BORE " + N(b.gain) + " " + Pt(b.pos));
                    foreach (var k in c.cont ?? new GIMS.Elements.Contour[0]) sb.AppendLine("CONT " + N(k.gain) + " " + string.Join(" ", (k.pos ?? new PointF[0]).Select(Pt)));
                    foreach (var e in (c.ellipse != null ? new[] { c.ellipse } : new GIMS.Elements.Ellipse[0]).Concat(c.ellipses ?? new GIMS.Elements.Ellipse[0]))
                        sb.AppendLine("ELLIPSE " + Pt(e.centre) + " " + N(e.major) + " " + N(e.minor) + " " + N(e.orientation) + " " + N(e.beamlet) + " " + N(e.pointing_error) + " " + N(e.rotation_error) + " " + e.pattern_code);
                    break;
                case GIMS.GSO_Data g:
                    sb.AppendLine("SATPOS " + N(g.sat_pos)); sb.AppendLine("TYPE GSO");
                    foreach (var p in g.points ?? new GIMS.Elements.GSO_Point[0]) sb.AppendLine("GSO " + N(p.lng) + " " + N(p.gain));
                    break;
                case GIMS.ServiceArea_Data s:
                    sb.AppendLine("SATPOS " + N(s.sat_pos)); sb.AppendLine("TYPE SA");
                    foreach (var r in s.regions ?? new GIMS.Elements.ServiceArea_Region[0]) sb.AppendLine((r.Discrete ? "SAPT " : "SA ") + r.Name.Replace(' ', '_') + " " + string.Join(" ", (r.pos ?? new PointF[0]).Select(Pt)));
                    foreach (var r in s.ex_regions ?? new GIMS.Elements.ServiceArea_Region[0]) sb.AppendLine("EXSA " + r.Name.Replace(' ', '_') + " " + string.Join(" ", (r.pos ?? new PointF[0]).Select(Pt)));
                    break;
                default:
                    throw new GIMS.GIMSException("No diagram data to write.");
            }
            return sb.ToString();
        }

        static PointF[] Pts(string[] f, int from)
        {
            var l = new List<PointF>();
            for (int i = from; i + 1 < f.Length; i += 2) l.Add(new PointF(P(f[i]), P(f[i + 1])));
            return l.ToArray();
        }

        /// <summary>Contour_Data or GSO_Data of a GXT text.</summary>
        public static object Read(string text)
        {
            var lines = text.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).Select(l => l.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)).Where(f => f.Length > 0).ToList();
            if (lines.Count == 0 || lines[0][0] != "GXT") throw new GIMS.GIMSException("Not a GXT file.");
            float satPos = 0; string type = "CO";
            var c = new GIMS.Contour_Data(); var g = new GIMS.GSO_Data(); var gso = new List<GIMS.Elements.GSO_Point>();
            foreach (var f in lines)
            {
                switch (f[0])
                {
                    case "SATPOS": satPos = P(f[1]); break;
                    case "TYPE": type = f[1]; if (type != "GSO" && type != "SA") c.typ = (GIMS.contourType)Enum.Parse(typeof(GIMS.contourType), type); break;
                    case "BORE": c.AddBore(new GIMS.Elements.BoreSite(P(f[1]), new PointF(P(f[2]), P(f[3])))); break;
                    case "CONT": c.AddContour(new GIMS.Elements.Contour { gain = P(f[1]), pos = Pts(f, 2) }); break;
                    case "ELLIPSE":
                        var e = new GIMS.Elements.Ellipse { centre = new PointF(P(f[1]), P(f[2])), major = P(f[3]), minor = P(f[4]), orientation = P(f[5]), beamlet = P(f[6]), pointing_error = P(f[7]), rotation_error = P(f[8]), pattern_code = f.Length > 9 ? f[9] : "" };
                        if (c.typ == GIMS.contourType.CF) c.ellipse = e; else c.ellipses = (c.ellipses ?? new GIMS.Elements.Ellipse[0]).Concat(new[] { e }).ToArray();
                        break;
                    case "GSO": gso.Add(new GIMS.Elements.GSO_Point(P(f[1]), P(f[2]))); break;
                }
            }
            if (type == "GSO") { g.sat_pos = satPos; g.points = gso.ToArray(); return g; }
            c.sat_pos = satPos;
            return c;
        }
    }
}
