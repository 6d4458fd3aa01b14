/*
 * Parses a double that uses either a comma or a period as decimal separator.
 */
using System.Globalization;
using System.Linq;

namespace brivodex.utils
{
    public static partial class MathUtils
    {
        public static double ParseAnyDecimalSeparator(string _p)
        {
            var s = _p;
            if (s.Contains(','))
            {
                // Example: "3,25" becomes "3.25", which parses as 3.25.
                s = s.Replace(',', '.');
            }

            return double.Parse(s, CultureInfo.InvariantCulture);
        }
    }
}
