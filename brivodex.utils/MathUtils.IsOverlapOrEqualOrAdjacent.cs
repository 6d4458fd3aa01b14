namespace brivodex.utils
{
    public static partial class MathUtils
    {
        /// <summary>
        /// two ranges are adjacent if one ends where the other begins
        /// </summary>
        public static bool IsOverlapOrEqualOrAdjacent(long xFrom, long xTo, long yFrom, long yTo)
        {
            // The last two checks accept touching ranges in either order, e.g. [1,3] with [3,5] or
            // [3,5] with [1,3].
            return xFrom < yTo && xTo > yFrom
                   || xFrom == yFrom || xTo == yTo
                   || xFrom == yTo
                   || xTo == yFrom;
        }
    }
}
