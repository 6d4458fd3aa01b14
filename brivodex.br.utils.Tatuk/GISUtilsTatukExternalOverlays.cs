using TatukGIS.NDK;

namespace brivodex.br.utils
{
    /// <summary>
    /// The polygon overlays that PerformOperation calls, run by the toolkit's topology object t.
    /// </summary>
    public partial class GISUtilsTatukExternal
    {
        /// <summary>
        /// An overlay that gives no polygon is reported as failed, so the caller returns an empty
        /// intersection.
        /// </summary>
        private static TGIS_Shape IntersectOverlappingShapesPoly(TGIS_Shape shp1, TGIS_Shape shp2, out bool polygon_overlay_failed)
        {
            TGIS_Shape result = t.Intersection(shp1, shp2);
            polygon_overlay_failed = result == null;
            return result;
        }

        private static TGIS_Shape DifferenceBfromAShapesPoly(TGIS_Shape shp1, TGIS_Shape shp2)
        {
            return t.Difference(shp1, shp2);
        }

        private static TGIS_Shape Union(TGIS_Shape shp1, TGIS_Shape shp2)
        {
            return t.Union(shp1, shp2);
        }
    }
}
