/*
 * Sorts doubles in descending order by negating the default double comparison.
 */
using System;
using System.Collections.Generic;

namespace brivodex.br.utils
{
    class ReverseDoubleComparer : IComparer<double>
    {
        public int Compare(double x, double y)
        {
            return -x.CompareTo(y);
        }
    }
}
