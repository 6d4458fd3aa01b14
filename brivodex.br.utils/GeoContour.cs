/*
 * Holds a multi-part contour of plain longitude/latitude points. It is built empty or converted
 * from a WideGeoContourSansBearing, one part at a time, through GeoContourPart. IsEmpty decides
 * whether ToString writes a point listing. Shift returns a new contour by shifting each part
 * through GeoContourPart.Shift, and the source is never modified.
 */
namespace brivodex.br.utils
{
    using System;
    using System.Collections.Generic;
    using System.Text;

    public  class GeoContour
    {
        /// <summary>
        /// Each wide part is converted by GeoContourPart, which reads X and Y as longitude and
        /// latitude degrees without folding them. The part list is sized to the source part count
        /// before filling.
        /// </summary>
        public GeoContour(WideGeoContourSansBearing c)
        {
            Parts = new List<GeoContourPart>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                Parts.Add(new GeoContourPart(part));
            }
        }

        /// <summary>
        /// A contour counts as empty unless at least one part has three or more points. So a
        /// contour whose parts hold only two points each is still empty and prints as nb_points=0.
        /// </summary>
        public bool IsEmpty
        {
            get
            {
                if (Parts == null || Parts.Count == 0)
                    return true;

                foreach (GeoContourPart part in Parts)
                {
                    if (part.Points != null && part.Points.Count>=3)
                        return false;
                }

                return true;
            }
        }
        public List<GeoContourPart> Parts { get; set; }

        public GeoContour()
        {
            Parts = new List<GeoContourPart>();
        }

        public override string ToString()
        {
            if (IsEmpty)
                return "nb_points=0" + Environment.NewLine;

            var sb = new StringBuilder();

            sb.AppendLine("nb_parts="+Parts.Count);
            foreach (GeoContourPart part in Parts)
            {
                sb.AppendLine("nb_points="+part.Points.Count);
                foreach (GeoPoint p in part.Points)
                {
                    sb.AppendLine(p.LongitudeAsDegrees+";"+p.LatitudeAsDegrees);
                }
            }

            return sb.ToString();
        }

        public static GeoContour Shift(GeoContour c, double longitudeShiftDeg)
        {
            return Shift(c, longitudeShiftDeg, 0.0);
        }

        public static GeoContour Shift(GeoContour c, double longitudeShiftDeg, double latitudeShiftDeg)
        {
            var c2 = new GeoContour();
            c2.Parts = new List<GeoContourPart>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                c2.Parts.Add(GeoContourPart.Shift(part, longitudeShiftDeg, latitudeShiftDeg));
            }

            return c2;
        }
    }
}
