/*
 * Reports whether two ranges share some length but are not exactly the same range.
 */
namespace brivodex.utils
{
    public static partial class MathUtils
    {
        public static bool IsOverlapButNotEqual(long xFrom, long xTo, long yFrom, long yTo)
        {
            return xFrom < yTo && xTo > yFrom
                   && (xFrom != yFrom || xTo != yTo);
        }
    }
}
