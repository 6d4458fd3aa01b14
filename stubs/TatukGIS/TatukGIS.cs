// Stand-in for the TatukGIS toolkit (commercial, not served): only the members that
// brivodex.br.utils.Tatuk/GISUtilsTatukExternal.cs calls. Shapes are planar polygons whose parts are
// loose rings (even-odd); predicates and overlays are handed on to NetTopologySuite.
// The licence stays in force: SetLicense takes no key as valid, and every operation refuses until
// licensed. Only a test may mark it licensed (internal, visible to GISUtils.Tests alone).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using NetTopologySuite.Geometries;

[assembly: InternalsVisibleTo("GISUtils.Tests")]

namespace TatukGIS.NDK
{
    public static class TGIS_LicenseManager
    {
        internal static bool Licensed;

        public static void SetLicense(string key) { }

        internal static void Check()
        {
            if (!Licensed)
                throw new InvalidOperationException("TatukGIS: no valid licence");
        }
    }

    public enum TGIS_ShapeType { Polygon }

    public enum TGIS_Lock { Extent }

    public class TGIS_Point
    {
        public double X;
        public double Y;
    }

    public static class TGIS_Utils
    {
        public static TGIS_Point GisPoint(double x, double y)
        {
            return new TGIS_Point { X = x, Y = y };
        }
    }

    public class TGIS_Shape
    {
        private static readonly GeometryFactory factory = new GeometryFactory();
        private readonly List<List<TGIS_Point>> parts = new List<List<TGIS_Point>>();

        public int GetNumParts() { return parts.Count; }
        public int GetPartSize(int part) { return parts[part].Count; }
        public TGIS_Point GetPoint(int part, int index) { return parts[part][index]; }
        public void Lock(TGIS_Lock what) { }
        public void Unlock() { }
        public void AddPart() { parts.Add(new List<TGIS_Point>()); }
        public void AddPoint(TGIS_Point p) { parts[parts.Count - 1].Add(p); }

        public bool Overlap(TGIS_Shape s) { return Geometry().Overlaps(s.Geometry()); }
        public bool Intersect(TGIS_Shape s) { return Geometry().Intersects(s.Geometry()); }
        public bool Disjoint(TGIS_Shape s) { return Geometry().Disjoint(s.Geometry()); }
        public bool Touch(TGIS_Shape s) { return Geometry().Touches(s.Geometry()); }
        public bool Within(TGIS_Shape s) { return Geometry().Within(s.Geometry()); }
        public bool Contains(TGIS_Shape s) { return Geometry().Contains(s.Geometry()); }
        public bool Cross(TGIS_Shape s) { return Geometry().Crosses(s.Geometry()); }

        /// <summary>The parts folded even-odd into one polygonal geometry.</summary>
        internal Geometry Geometry()
        {
            TGIS_LicenseManager.Check();
            Geometry g = factory.CreatePolygon();
            foreach (var part in parts)
                g = g.SymmetricDifference(factory.CreatePolygon(part.Select(p => new Coordinate(p.X, p.Y)).ToArray()));
            return g;
        }

        /// <summary>Each shell and hole of g becomes one closed part; null when g is empty.</summary>
        internal static TGIS_Shape FromGeometry(Geometry g)
        {
            if (g.IsEmpty)
                return null;
            var shp = new TGIS_Shape();
            for (int i = 0; i < g.NumGeometries; i++)
            {
                var poly = g.GetGeometryN(i) as Polygon;
                if (poly == null)
                    continue;
                foreach (var ring in new[] { poly.Shell }.Concat(poly.Holes))
                {
                    shp.AddPart();
                    foreach (var c in ring.Coordinates)
                        shp.AddPoint(TGIS_Utils.GisPoint(c.X, c.Y));
                }
            }
            return shp.parts.Count == 0 ? null : shp;
        }
    }

    /// <summary>Polygon overlays; each returns null for an empty result.</summary>
    public class TGIS_Topology
    {
        public TGIS_Shape Intersection(TGIS_Shape a, TGIS_Shape b) { return TGIS_Shape.FromGeometry(a.Geometry().Intersection(b.Geometry())); }
        public TGIS_Shape Difference(TGIS_Shape a, TGIS_Shape b) { return TGIS_Shape.FromGeometry(a.Geometry().Difference(b.Geometry())); }
        public TGIS_Shape Union(TGIS_Shape a, TGIS_Shape b) { return TGIS_Shape.FromGeometry(a.Geometry().Union(b.Geometry())); }
    }

    public class TGIS_LayerVector
    {
        public string Name { get; set; }

        public TGIS_Shape CreateShape(TGIS_ShapeType type)
        {
            TGIS_LicenseManager.Check();
            return new TGIS_Shape();
        }
    }

    public interface IGIS_Viewer
    {
        List<TGIS_LayerVector> Items { get; }
        void Add(TGIS_LayerVector layer);
        void Delete(string name);
    }
}

namespace TatukGIS.NDK.WinForms
{
    /// <summary>A viewer that only holds layers; nothing is drawn.</summary>
    public class TGIS_ViewerBmp : IGIS_Viewer
    {
        public TGIS_ViewerBmp(int width, int height) { Items = new List<TGIS_LayerVector>(); }
        public List<TGIS_LayerVector> Items { get; private set; }
        public void Add(TGIS_LayerVector layer) { Items.Add(layer); }
        public void Delete(string name) { Items.RemoveAll(l => l.Name == name); }
    }
}
