using System;
using System.Collections.Generic;

namespace brivodex.utils
{
    public static partial class MathUtils
    {
        /// <summary>
        /// try to collapse/condense X intersecting ranges into one - fewer - cover all
        /// </summary>
        /// <param name="list">try to collapse which intersecting ranges</param>
        /// <param name="toRemove">what item (in list) indexes can be removed - assume to be in ascending order</param>
        public static void TryCollapseRanges(SortedList<long, long> list, out List<int> toRemove)
        {
            // An empty or one-item list leaves toRemove empty. Indexes are added in ascending
            // order, and the list itself is never shortened here.
            toRemove = new List<int>();
            int cur = 0;
            for (int i = 0; i < list.Count - 1; i++)
            {
                if (IsOverlapOrEqualOrAdjacent(list.Keys[cur], list.Values[cur], list.Keys[i + 1],list.Values[i + 1]))
                {
                    toRemove.Add(i + 1);
                    // Keeps the earlier start key and stretches its end to the larger of the two
                    // ends, e.g. [1,5] and [3,4] give [1,5].
                    list[list.Keys[cur]] = Math.Max(list.Values[cur], list.Values[i + 1]);
                    continue; // keep comparing the merged range with the next one
                }
                cur = i + 1;
            }
        }
    }
}
