namespace brivodex.utils
{
    public static partial class MathUtils
    {
        /// <summary>
        /// determines whether a range is within another range
        /// </summary>
        public static bool IsWithinOrEqual(long aFrom, long aTo, long bFrom, long bTo)
        {
            // Both ends are inclusive, so equal ranges count, e.g. [2,4] is within [1,4].
            return aFrom >= bFrom && aTo <= bTo;
        }
    }
}
