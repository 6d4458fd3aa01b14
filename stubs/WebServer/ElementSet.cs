// Part of the Space-Track stand-in (see SpaceTrackSite.cs): one element set of the TLE data file, read
// from its fixed columns, and the satcat and tle records the site returns for it.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace WebServer
{
    /// <summary>
    /// Builds Space-Track-style tle and satcat records from the element set alone, where
    /// Space-Track takes them from its catalogue. So a field the two lines cannot give is fixed or
    /// left null here. OBJECT_TYPE, for one, is PAYLOAD for every object, where Space-Track also
    /// gives rocket bodies and debris.
    /// </summary>
    internal sealed class ElementSet
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        public readonly string Name, Line1, Line2, Norad, Designator;
        public readonly DateTime Epoch;
        private readonly double meanMotion, eccentricity, inclination;

        public ElementSet(string line0, string line1, string line2)
        {
            Line1 = line1.TrimEnd();
            Line2 = line2.TrimEnd();
            if (Line1.Length < 69 || Line2.Length < 69 || !Line1.StartsWith("1 ") || !Line2.StartsWith("2 "))
                throw new FormatException("Not a two-line element set: " + Line1);
            Norad = int.Parse(Line1.Substring(2, 5).Trim()).ToString();
            string name = line0.Trim();
            Name = name.StartsWith("0 ") ? name.Substring(2).Trim() : name;
            if (Name == "") Name = Norad;
            string d = Line1.Substring(9, 8).Trim();
            Designator = d.Length >= 5 ? (int.Parse(d.Substring(0, 2)) < 57 ? "20" : "19") + d.Substring(0, 2) + "-" + d.Substring(2) : d;
            int year = int.Parse(Line1.Substring(18, 2));
            year += year < 57 ? 2000 : 1900;
            double day = double.Parse(Line1.Substring(20, 12), Inv);
            Epoch = new DateTime(year, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddTicks((long)Math.Round((day - 1) * TimeSpan.TicksPerDay / 10.0) * 10);
            inclination = double.Parse(Line2.Substring(8, 8), Inv);
            eccentricity = double.Parse("0." + Line2.Substring(26, 7).Trim(), Inv);
            meanMotion = double.Parse(Line2.Substring(52, 11), Inv);
        }

        public static DateTime ParseEpoch(string s)
        {
            return DateTime.ParseExact(s, "yyyy-MM-dd HH:mm:ss", Inv, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal);
        }

        private static string Exp(string field)
        {
            field = field.Replace(" ", "");
            int split = Math.Max(field.LastIndexOf('-'), field.LastIndexOf('+'));
            if (split <= 0) return "0";
            string mantissa = field.Substring(0, split);
            string sign = mantissa.StartsWith("-") ? "-" : "";
            double v = double.Parse(sign + "0." + mantissa.TrimStart('-', '+'), Inv) * Math.Pow(10, int.Parse(field.Substring(split), Inv));
            return v.ToString("R", Inv);
        }

        private static string Num(double v) { return v.ToString("R", Inv); }

        /// <summary>Apogee, perigee (km above a 6378.135 km Earth) and period (min) from the mean motion.</summary>
        private double[] Orbit()
        {
            double n = meanMotion * 2 * Math.PI / 86400.0;
            double a = Math.Pow(398600.8 / (n * n), 1.0 / 3.0);
            return new[] { a * (1 + eccentricity) - 6378.135, a * (1 - eccentricity) - 6378.135, 1440.0 / meanMotion };
        }

        public Dictionary<string, string> ToTleRecord()
        {
            DateTime whole = new DateTime(Epoch.Year, Epoch.Month, Epoch.Day, Epoch.Hour, Epoch.Minute, Epoch.Second, DateTimeKind.Utc);
            return new Dictionary<string, string>
            {
                {"ORDINAL", "1"}, {"COMMENT", "GENERATED VIA SPACETRACK.ORG API"}, {"ORIGINATOR", "ZendaDor stand-in"},
                {"NORAD_CAT_ID", Norad}, {"OBJECT_NAME", Name}, {"OBJECT_TYPE", "PAYLOAD"},
                {"CLASSIFICATION_TYPE", Line1.Substring(7, 1)}, {"INTLDES", Line1.Substring(9, 8).Trim()},
                {"EPOCH", whole.ToString("yyyy-MM-dd HH:mm:ss", Inv)}, {"EPOCH_MICROSECONDS", ((Epoch - whole).Ticks / 10).ToString(Inv)},
                {"MEAN_MOTION", Num(meanMotion)}, {"ECCENTRICITY", Num(eccentricity)}, {"INCLINATION", Num(inclination)},
                {"RA_OF_ASC_NODE", Line2.Substring(17, 8).Trim()}, {"ARG_OF_PERICENTER", Line2.Substring(34, 8).Trim()},
                {"MEAN_ANOMALY", Line2.Substring(43, 8).Trim()}, {"EPHEMERIS_TYPE", Line1.Substring(62, 1).Trim()},
                {"ELEMENT_SET_NO", Line1.Substring(64, 4).Trim()}, {"REV_AT_EPOCH", Line2.Substring(63, 5).Trim()},
                {"BSTAR", Exp(Line1.Substring(53, 8))}, {"MEAN_MOTION_DOT", Num(double.Parse(Line1.Substring(33, 10), Inv))},
                {"MEAN_MOTION_DDOT", Exp(Line1.Substring(44, 8))}, {"FILE", "1"},
                {"TLE_LINE0", "0 " + Name}, {"TLE_LINE1", Line1}, {"TLE_LINE2", Line2},
                {"OBJECT_ID", Designator}, {"OBJECT_NUMBER", Norad},
            };
        }

        public Dictionary<string, string> ToSatCatRecord()
        {
            double[] o = Orbit();
            string d = Line1.Substring(9, 8).Trim();
            // Space-Track's satcat carries the country, launch date and launch site, but here they
            // stay null. Period, apogee and perigee come from the mean motion and eccentricity
            // through Orbit, not from catalogue values.
            return new Dictionary<string, string>
            {
                {"INTLDES", Designator}, {"NORAD_CAT_ID", Norad}, {"OBJECT_TYPE", "PAYLOAD"}, {"SATNAME", Name},
                {"COUNTRY", null}, {"LAUNCH", null}, {"SITE", null}, {"DECAY", null},
                {"PERIOD", o[2].ToString("0.00", Inv)}, {"INCLINATION", inclination.ToString("0.00", Inv)},
                {"APOGEE", o[0].ToString("0", Inv)}, {"PERIGEE", o[1].ToString("0", Inv)},
                {"COMMENT", null}, {"COMMENTCODE", null}, {"RCSVALUE", null}, {"RCS_SIZE", null}, {"FILE", "1"},
                {"LAUNCH_YEAR", Designator.Length >= 4 ? Designator.Substring(0, 4) : null},
                {"LAUNCH_NUM", d.Length >= 5 ? int.Parse(d.Substring(2, 3)).ToString() : null},
                {"LAUNCH_PIECE", d.Length > 5 ? d.Substring(5) : null}, {"CURRENT", "Y"},
                {"OBJECT_NAME", Name}, {"OBJECT_ID", Designator}, {"OBJECT_NUMBER", Norad},
            };
        }
    }
}
