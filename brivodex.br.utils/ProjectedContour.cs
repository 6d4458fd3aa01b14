/*
 * A multi-part contour of ProjectedPoint values, built empty or converted from a wide or geo
 * contour one part at a time through ProjectedContourPart. It uses the same emptiness rule and
 * text layout as the geo contour classes. Shift returns a new contour moved point by point through
 * ProjectedPoint.Shift. WideExtent merges the extents of the parts.
 */
namespace brivodex.br.utils
{
    using System;
    using System.Collections.Generic;
    using System.Text;

    public  class ProjectedContour
    {
        /// <summary>
        /// The contour is empty unless some part has at least three points. Parts whose Points list
        /// is null are skipped here rather than read.
        /// </summary>
        public bool IsEmpty
        {
            get
            {
                if (Parts == null || Parts.Count == 0)
                    return true;

                foreach (ProjectedContourPart part in Parts)
                {
                    if (part.Points != null && part.Points.Count>=3)
                        return false;
                }

                return true;
            }
        }
        public List<ProjectedContourPart> Parts { get; set; }

        public ProjectedContour()
        {
            Parts = new List<ProjectedContourPart>();
        }

        public ProjectedContour(WideGeoContourWithBearing c)
        {
            Parts = new List<ProjectedContourPart>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                Parts.Add(new ProjectedContourPart(part));
            }
        }

        public ProjectedContour(GeoContour c)
        {
            Parts = new List<ProjectedContourPart>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                Parts.Add(new ProjectedContourPart(part));
            }
        }

        public ProjectedContour(WideGeoContourSansBearing c)
        {
            Parts = new List<ProjectedContourPart>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                Parts.Add(new ProjectedContourPart(part));
            }
        }

        /// <summary>
        /// Numbers are joined by string concatenation, so they follow the current culture's number
        /// format.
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
                    sb.AppendLine(p.X+";"+p.Y);
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Shifts X only, by delegating with a Y shift of zero.
        /// </summary>
        public static ProjectedContour Shift(ProjectedContour c, double xShiftDeg)
        {
            return Shift(c, xShiftDeg, 0.0);
        }

        /// <summary>
        /// Builds a new contour with new parts, so the source lists are left untouched.
        /// </summary>
        public static ProjectedContour Shift(ProjectedContour c, double xShiftDeg, double yShiftDeg)
        {
            var c2 = new ProjectedContour();
            c2.Parts = new List<ProjectedContourPart>(c.Parts.Count);
            foreach (var part in c.Parts)
            {
                c2.Parts.Add(ProjectedContourPart.Shift(part, xShiftDeg, yShiftDeg));
            }

            return c2;
        }

        /// <summary>
        /// Recomputed on every access by taking the min and max of each part's bounds. With no
        /// parts, xMin stays at double.MaxValue, above xMax at double.MinValue.
        /// </summary>
        public ProjectedExtent WideExtent
        {
            get
            {
                var yMin = double.MaxValue;
                var xMin = double.MaxValue;
                var yMax = double.MinValue;
                var xMax = double.MinValue;

                foreach (var part in Parts)
                {
                    var ext = part.WideExtent;
                    yMin = Math.Min(yMin, ext.yMin);
                    yMax = Math.Max(yMax, ext.yMax);
                    xMin = Math.Min(xMin, ext.xMin);
                    xMax = Math.Max(xMax, ext.xMax);
                }

                return new ProjectedExtent(xMin, yMin, xMax, yMax);
            }
        }
    }
}
