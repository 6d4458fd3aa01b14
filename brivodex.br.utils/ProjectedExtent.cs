/*
 * An immutable axis-aligned box with X and Y bounds, offering intersection, an overlap test and
 * union.
 */
namespace brivodex.br.utils
{
    using System;
    public class ProjectedExtent
    {
        public readonly double yMin;
        public readonly double xMin;
        public readonly double yMax;
        public readonly double xMax;

        /// <summary>
        /// The arguments arrive as x-min, y-min, x-max, y-max, which differs from the order the
        /// fields are declared in.
        /// </summary>
        public ProjectedExtent(double bigLonDegMin, double bigLatDegMin, double bigLonDegMax, double bigLatDegMax)
        {
            this.xMin = bigLonDegMin;
            this.xMax = bigLonDegMax;
            this.yMin = bigLatDegMin;
            this.yMax = bigLatDegMax;
        }

        public ProjectedExtent Intersect(ProjectedExtent e2)
        {
            // Boxes that only touch still intersect. For example, xMax 10 against e2.xMin 10
            // yields a zero-width box at X 10. Null is returned only when the boxes are separated.
            if (yMax < e2.yMin || xMax < e2.xMin || yMin > e2.yMax || xMin > e2.xMax)
                return null;

            return new ProjectedExtent(Math.Max(xMin, e2.xMin), Math.Max(yMin, e2.yMin), Math.Min(xMax, e2.xMax), Math.Min(yMax, e2.yMax));
        }

        public bool Overlaps(ProjectedExtent e2)
        {
            return null != Intersect(e2);
        }

        /// <summary>
        /// Returns the smallest box covering both, even when they do not overlap.
        /// </summary>
        public ProjectedExtent Union(ProjectedExtent e2)
        {
            return new ProjectedExtent(Math.Min(xMin, e2.xMin), Math.Min(yMin, e2.yMin), Math.Max(xMax, e2.xMax), Math.Max(yMax, e2.yMax));
        }


    }
}
