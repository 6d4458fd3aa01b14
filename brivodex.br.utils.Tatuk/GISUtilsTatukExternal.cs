/*
 * Runs polygon intersection, difference and union on ProjectedContour values through the TatukGIS
 * library, then converts the result back with a tag on each point saying where it came from. The
 * public contour methods deal with empty inputs first, then call PerformOperation. That method
 * records the origin of every input vertex by exact X and Y, builds both polygons in a fresh
 * vector layer of a shared off-screen viewer, and picks a result from spatial predicates.
 * GetContour then rebuilds the contour and drops some parts by those origins. The viewer and
 * topology objects are lazily created statics, so every call uses the same viewer.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using TatukGIS.NDK;
using TatukGIS.NDK.WinForms;

namespace brivodex.br.utils
{    
    public partial class GISUtilsTatukExternal
    {
        /// <summary>
        /// If either side is empty the result is a new empty contour, and the library is never
        /// called.
        /// </summary>
        public static ProjectedContour Intersect(ProjectedContour c1, ProjectedContour c2)
        {
            if(c1.IsEmpty || c2.IsEmpty)
                return new ProjectedContour();

            return PerformOperation(c1, c2, GISOperation.intersection);
        }

        /// <summary>
        /// Keeps the area of c1 that c2 does not cover. An empty c2 returns the same c1 instance,
        /// not a copy.
        /// </summary>
        public static ProjectedContour DifferenceBfromA(ProjectedContour c1, ProjectedContour c2)
        {
            if(c1.IsEmpty)
                return new ProjectedContour();
            
            if(c2.IsEmpty)
                return c1;

            return PerformOperation(c1, c2, GISOperation.difference);
        }

        /// <summary>
        /// If one side is empty the other side is returned as is, so the caller may get back one of
        /// its own arguments.
        /// </summary>
        public static ProjectedContour Union(ProjectedContour c1, ProjectedContour c2)
        {
            if(c1.IsEmpty && c2.IsEmpty)
                return new ProjectedContour(); 
            
            if(c1.IsEmpty)
                return c2;

            if(c2.IsEmpty)
                return c1;
            
            return PerformOperation(c1, c2, GISOperation.union);
        }

         /// <summary>
         /// c1 becomes shps[0] and c2 becomes shps[1], so the order of the arguments carries
         /// through to the shape-level operation.
         /// </summary>
         public static ProjectedContour PerformOperation(ProjectedContour c1, ProjectedContour c2, GISOperation op)
        {
            Dictionary<double, Dictionary<double, PointOrigin>> origins; //<pontox, <pontoy>>
            var shps = CreateShapes(new[] { c1, c2 }, out origins);
            // A null shape from the shape-level step becomes an empty contour in GetContour.
            return GetContour(PerformOperation(shps[0], shps[1], op), origins);
        }

        /// <summary>
        /// Lazily created topology object, reached only through the t property.
        /// </summary>
        private static TatukGIS.NDK.TGIS_Topology _t_do_not_use_directly = null;
        /// <summary>
        /// Runs once before the first static member is used, so the license is set before any shape
        /// or viewer is created.
        /// </summary>
        static GISUtilsTatukExternal()
        {
            Initialize();
        }

        public static void Initialize()
        {
            TatukGIS.NDK.TGIS_LicenseManager.SetLicense("YOUR_TATUKGIS_LICENSE_KEY");
        }

        /// <summary>
        /// Creates the topology object on first read and returns that same instance after that.
        /// </summary>
        protected static TGIS_Topology t
        {
            get { return _t_do_not_use_directly = _t_do_not_use_directly ?? new TGIS_Topology(); }
        }

        private static IGIS_Viewer _GIS_do_not_use_me_directly = null;
        /// <summary>
        /// A 100x100 bitmap viewer that exists only to own the vector layers that shapes are
        /// created in. It is made once and shared by all calls.
        /// </summary>
        protected static IGIS_Viewer GIS
        {
            get
            {
                if (_GIS_do_not_use_me_directly == null)
                    _GIS_do_not_use_me_directly = new TGIS_ViewerBmp(100, 100);

                return _GIS_do_not_use_me_directly;
            }
        }


        /// <summary>
        /// Point origins come from the map built by CreateShapes. A vertex that is not in the map,
        /// such as a new crossing point that matches no input vertex exactly, is tagged both.
        /// </summary>
        private static ProjectedContour GetContour(TGIS_Shape shp, Dictionary<double, Dictionary<double, PointOrigin>> origins)
        {
            if(shp == null)
                return new ProjectedContour();

            ProjectedContour _result = new ProjectedContour();
            _result.Parts = new List<ProjectedContourPart>();
            for (int i = 0; i < shp.GetNumParts(); i++)
            {
                ProjectedContourPart _part = new ProjectedContourPart();
                List<ProjectedPoint> pts = new List<ProjectedPoint>();
                // Copies every vertex except the last one. The last one is added after the loop
                // only if it differs from the first. So a ring of 5 stored points whose last point
                // repeats the first comes back as 4 open points, and AddPolygonPart closes it
                // again later.
                for (int j = 0; j < shp.GetPartSize(i) - 1; j++)
                {
                    TGIS_Point p = shp.GetPoint(i, j);
                    PointOrigin p_origin = PointOrigin.both;
                    if(origins.ContainsKey(p.X) && origins[p.X].ContainsKey(p.Y))
                        p_origin = origins[p.X][p.Y];

                    pts.Add(new ProjectedPoint(p.X, p.Y, p_origin));
                }

                //close the polygon
                if (pts[0].X != shp.GetPoint(i, shp.GetPartSize(i) - 1).X || pts[0].Y != shp.GetPoint(i, shp.GetPartSize(i) - 1).Y)
                {
                   TGIS_Point p = shp.GetPoint(i, shp.GetPartSize(i) - 1);
                   PointOrigin p_origin = PointOrigin.both;
                   if(origins.ContainsKey(p.X) && origins[p.X].ContainsKey(p.Y))
                       p_origin = origins[p.X][p.Y];
                   
                   pts.Add(new ProjectedPoint(p.X, p.Y, p_origin));
                }

                //keep the part only if it has an intersection point or no point coming from a single polygon
                {
                    // Any point tagged unknown throws an exception. intersection_found is set by
                    // any intersection point. unknown_found is set by any point whose origin is
                    // neither intersection nor both.
                    bool intersection_found = false;
                    bool unknown_found = false;
                    int intersection_count = 0;
                    int unknown_count = 0;
                    
                    foreach (ProjectedPoint p in pts)
                    {
                        if (p.origin == PointOrigin.intersection)
                        {
                            intersection_found = true;
                            intersection_count++;
                        }
                        else if(p.origin == PointOrigin.unknown)
                            throw new ApplicationException("unknown point origin");
                        else if(p.origin != PointOrigin.both)
                            unknown_found = true;
                        else
                        {
                            //shared by both polygons - useless
                            unknown_count++;
                        }
                    }

                    // Example: a part whose points are all both is kept. A part with one point of
                    // another origin and no intersection point is dropped. Adding one intersection
                    // point keeps it again.
                    if (intersection_found || !unknown_found)
                    {
                        _part.Points = pts;
                        _result.Parts.Add(_part);
                    }
                }
            }

            return _result;
        }

        /// <summary>
        /// Checks the operation first. Any value other than the three handled ones throws before a
        /// predicate is evaluated.
        /// </summary>
        private static TGIS_Shape PerformOperation(TGIS_Shape shp1, TGIS_Shape shp2, GISOperation op)
        {
            bool op_is_valid = false;
            switch(op)
            {
                case GISOperation.intersection:
                op_is_valid = true;
                    break;
                case GISOperation.difference:
                    op_is_valid = true;
                    break;
                case GISOperation.union:
                    op_is_valid = true;
                    break;
                default:
                    throw new ApplicationException();
            }

            if (!op_is_valid)
                throw new ApplicationException();

            // All the predicates are computed up front, whichever operation is asked for. cross
            // and cross2 are not read below.
            bool same_position_overlap = shp1.Overlap(shp2);
            bool are_shapes_equal = AreShapesEqual(shp1, shp2);
            bool intersection = shp1.Intersect(shp2);
            bool disjoint = shp1.Disjoint(shp2);
            bool touch = shp1.Touch(shp2);
            bool within = shp1.Within(shp2);
            bool contains = shp1.Contains(shp2);
            bool cross = shp1.Cross(shp2);
            bool cross2 = shp2.Cross(shp1); 

            switch(op)
            {
                case GISOperation.intersection:
                {
                    // If the overlay returns null and reports failure, the result is null, which
                    // becomes an empty contour. A null result without the failure flag throws.
                    if (same_position_overlap || intersection)
                    {
                        bool polygon_overlay_failed;
                        TGIS_Shape result = IntersectOverlappingShapesPoly(shp1, shp2, out polygon_overlay_failed);

                        if (result == null && polygon_overlay_failed)
                            return null;
                        else if (result != null)
                            return result;
                        else
                            throw new ApplicationException("normally, we cannot reach here");
                    }
                    else
                    {
                        // shp1 within shp2 means the intersection is shp1. shp1 containing shp2
                        // means it is shp2. Otherwise the shapes are taken as disjoint.
                        if (within || are_shapes_equal)
                            return shp1;
                        else if (contains)
                            return shp2;
                        else //disjoint
                            return null;
                    }
                }
                case GISOperation.difference:
                {
                    // Shapes that do not meet give shp1 unchanged; equal shapes give null here,
                    // and the caller turns null into an empty contour.
                    if (!are_shapes_equal && ( same_position_overlap || intersection || contains ))
                        return DifferenceBfromAShapesPoly(shp1, shp2);
                    else if (disjoint)
                        return shp1;
                    else
                        return null;
                }
                case GISOperation.union:
                {
                    // If one shape holds the other, the outer shape is the union. Equal shapes
                    // return shp2.
                    if(contains)
                        return shp1;
                    else if(are_shapes_equal || within )
                        return shp2;
                        // All other cases go to the Union overload that takes TGIS_Shape
                        // arguments.
                        return Union(shp1, shp2);
                }
                default:
                    throw new ApplicationException();    
            }
        }

        

        /// <summary>
        /// Compares exactly, part by part and point by point. The same ring with a different start
        /// vertex or a different direction counts as not equal.
        /// </summary>
        private static bool AreShapesEqual(TGIS_Shape shp1, TGIS_Shape shp2)
        {
            if (shp1 == null && shp2 == null)
                return true;
            // XOR is true when exactly one of the two shapes is null.
            if (shp1 == null ^ shp2 == null)
                return false;

            int parts = shp1.GetNumParts();
            if (shp2.GetNumParts() != parts)
                return false;

            for (int i = 0; i < parts; i++)
            {
                int points_in_this_part = shp1.GetPartSize(i);
                if (shp2.GetPartSize(i) != points_in_this_part)
                    return false;

                for (int j = 0; j < points_in_this_part; j++)
                {
                    TGIS_Point p1 = shp1.GetPoint(i, j);
                    TGIS_Point p2 = shp2.GetPoint(i, j);
                    if (p1.X != p2.X || p1.Y != p2.Y)
                        return false;
                }
            }

            return true;
        }

        public static void DeleteAllGISLayers(IGIS_Viewer gis)
        {
            if (gis != null && gis.Items != null)
            {
                // Walks from the end so that deleting a layer does not shift the indexes still to
                // be visited. Layers that are not vector layers stay in place.
                for (int i = gis.Items.Count - 1; i >= 0; i--)
                {
                    TGIS_LayerVector lv = gis.Items[i] as TGIS_LayerVector;
                    if (lv != null)
                    {
                        gis.Delete(lv.Name);
                    }
                }
            }
        }

        /// <summary>
        /// Example: if (1,2) is in both contours, the map keeps whichever of the two origins has
        /// the greater enum value. Points are keyed by exact doubles, so values that differ even
        /// slightly get separate entries.
        /// </summary>
        private static List<TGIS_Shape> CreateShapes(IEnumerable<ProjectedContour> contours, out Dictionary<double, Dictionary<double, PointOrigin>> origins) //<pontox, <pontoy>>
        {
            origins = new Dictionary<double, Dictionary<double, PointOrigin>>();
            foreach (ProjectedContour c in contours)
            {
                foreach (ProjectedContourPart pt in c.Parts)
                {
                    foreach (ProjectedPoint p in pt.Points)
                    {
                        Dictionary<double, PointOrigin> origin = null;
                        if (!origins.TryGetValue(p.X, out origin))
                        {
                            origin = new Dictionary<double, PointOrigin>();
                            origins.Add(p.X, origin);
                        }

                        if (origin.ContainsKey(p.Y))
                        {
                            if (p.origin > origin[p.Y])
                                origin[p.Y] = p.origin;
                        }
                        else
                            origin.Add(p.Y, p.origin);
                    }
                }
            }

            // Clears the shared viewer before adding the new layer, so calls that overlap in time
            // would interfere with each other's layers.
            GISUtilsTatukExternal.DeleteAllGISLayers(GIS);

            TGIS_LayerVector ll = new TGIS_LayerVector();
            GIS.Add(ll);
            return CreateShapes(contours, ll);
        }

        public static List<TGIS_Shape> CreateShapes(IEnumerable<ProjectedContour> contours, TGIS_LayerVector ll)
        {
            List<TGIS_Shape> _result = new List<TGIS_Shape>();
            foreach (ProjectedContour c in contours)
                _result.Add(CreatePolygon(c, ll));

            return _result;
        }

        protected static TGIS_Shape CreatePolygon(ProjectedContour c, TGIS_LayerVector ll)
        {
            // The shape belongs to layer ll, so it is tied to that layer's lifetime in the shared
            // viewer.
            TGIS_Shape shp = ll.CreateShape(TGIS_ShapeType.Polygon);
            DrawPolygon(c, shp);
            return shp;
        }

        private static void DrawPolygon(ProjectedContour c, TGIS_Shape shpPoly)
        {
            // Lock and Unlock bracket the whole build, so all parts are added between them.
            shpPoly.Lock(TGIS_Lock.Extent);
            foreach (ProjectedContourPart p in c.Parts)
            {
                AddPolygonPart(p.Points, shpPoly);
            }
            shpPoly.Unlock();
        }
        protected static void AddPolygonPart<T>(IReadOnlyList<T> _pts, TGIS_Shape shpPoly) where T : ProjectedPoint
        {
            // Capacity is Count + 1 to leave room for the closing point. The first point is
            // appended only when the ring is not already closed, so no point is stored twice at
            // the end.
            List<ProjectedPoint> pts = new List<ProjectedPoint>(_pts.Count + 1);
            pts.AddRange(_pts);
            if (_pts[0].X != _pts[_pts.Count - 1].X || _pts[0].Y != _pts[_pts.Count - 1].Y)
                pts.Add(_pts[0]);

            shpPoly.AddPart();
            for (int i = 0; i < pts.Count; i++)
            {
                shpPoly.AddPoint(TGIS_Utils.GisPoint(pts[i].X, pts[i].Y));
            }
        }
    }
}
