/*
 * Reports whether two ranges overlap with positive length or share a start or an end.
 */
namespace brivodex.utils
{
    public static partial class MathUtils
    {
        public static bool IsOverlapOrEqual(long xFrom, long xTo, long yFrom, long yTo)
        {
            return xFrom < yTo && xTo > yFrom
                   || xFrom == yFrom || xTo == yTo;
        }
    }
}
