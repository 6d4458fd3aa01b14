/*
 * Tests whether every value lies within a tolerance of the values' arithmetic mean.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace brivodex.utils
{
    public static partial class MathUtils
    {
        public static bool AreAllValuesWithinTolerance(IList<double> values, double tolerance)
        {
            if (values == null || values.Count == 0)
            {
                throw new ArgumentException();
            }

            if (tolerance < 0)
            {
                throw new ArgumentException();
            }

            var avg = values.Average();
            // A deviation equal to the tolerance still passes: {1, 2, 3} with tolerance 1 has mean
            // 2, so true.
            return !values.Any(v => Math.Abs(v - avg) > tolerance);
        }
    }
}
