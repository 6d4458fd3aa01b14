/*
 * Static geometry helpers for contours stored as point rings: angle conversions, parsing contour
 * text into projected or geographic contours, signed area and orientation, unwrapping rings that
 * cross the ±180 meridian into a wide longitude frame, clipping wide rings to a longitude and
 * latitude box, densifying and thinning ring points, duplicate checks, extent subdivision and
 * sliver removal. No state survives a call: parsers append problems to a caller's StringBuilder,
 * and the date-line and clipping state machines pass their state through ref arguments.
 * ConvertToWide output feeds TruncateByLongitude, whose WideGeoContourSansBearing result feeds
 * TruncateByLatitude. Geodesic distances, azimuths and crossings come from IdwmUtil.
 */
using brivodex.utils;
using brivodex.br.sts;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;


namespace brivodex.br.utils
{
    public class GISUtils
    {
        /// <summary>
        /// Degrees-to-radians factor, π/180. GetRadians multiplies by it and GetDegree divides by
        /// it, so 180 maps to π and π maps back to 180.
        /// </summary>
        public const double RAD = 0.017453292519943295;

        /// <summary>
        /// Longitude caps used by the two segment-intersection helpers. A segment reaching past 179
        /// is moved as a whole so that its eastern end sits on 179, e.g. ends at 170 and 200 move
        /// by -21 to 149 and 179. This keeps the geodesic calls inside ±180.
        /// </summary>
        private const double ALMOST_DATELINE_FROM_EAST = 179;
        /// <summary>
        /// Western counterpart: ends at -200 and -170 move by +21 to -179 and -149.
        /// </summary>
        private const double ALMOST_DATELINE_FROM_WEST = -179;

        /// <summary>
        /// Largest bearing difference from the last kept point that DecreaseResolution accepts for
        /// a point inserted by IncreaseContourResolution before it throws.
        /// </summary>
        private const double INCREASE_RESOLUTION_TOLERANCE = 0.01; // in degrees

        /// <summary>
        /// Minutes and seconds used by GetDegree(int, string, object, object) when the given value
        /// is DBNull, null or the int.MinValue marker.
        /// </summary>
        protected const int DEFAULT_MIN = 0;
        protected const int DEFAULT_SEC = 0;

        /// <summary>
        /// Plain scaling with no range check: 360 gives 2π and -90 gives -π/2.
        /// </summary>
        public static double GetRadians(double degree)
        {
            return RAD * degree;
        }

        /// <summary>
        /// Inverse of GetRadians(double). Any real radian value is accepted, so 3π returns 540.
        /// </summary>
        public static double GetDegree(double radian)
        {
            return radian / RAD;
        }

        /// <summary>
        /// The float is widened to double before the multiplication, so its single-precision
        /// rounding is kept; 0.1f, for example, becomes 0.100000001490116 degrees.
        /// </summary>
        public static double GetRadians(float degree)
        {
            return RAD * degree;
        }

        /// <summary>
        /// Float overload of the radian-to-degree division. The argument is widened to double
        /// first.
        /// </summary>
        public static double GetDegree(float radian)
        {
            return radian / RAD;
        }

        /// <summary>
        /// Reads the int as packed DDMMSS through GetDegree(int). C# picks this overload for any
        /// int argument, so GetRadians(90) means 0°0'90", i.e. 0.025°, not 90°. Whole degrees held
        /// in an int must be cast to double to reach the plain overload.
        /// </summary>
        public static double GetRadians(int DDMMSS)
        {
            return RAD * GetDegree(DDMMSS);
        }

        /// <summary>
        /// Unpacks a signed DDMMSS integer. The last two digits are seconds, the next two are
        /// minutes and the rest are degrees, all taken from the absolute value, so the sign applies
        /// to the whole angle. Example: -1233045 gives 45/3600 + 30/60 + 123 = 123.5125, returned
        /// as -123.5125. The fields are not range-checked, so 75 in the seconds slot adds 75/3600.
        /// int.MinValue makes Math.Abs throw OverflowException.
        /// </summary>
        public static double GetDegree(int DDMMSS)
        {
            // The degree term uses integer division, which is exact because it only drops the MMSS
            // digits before the doubles are added.
            double value = Math.Abs(DDMMSS) % 100 / 3600.0 +  // SS
                    Math.Abs(DDMMSS) / 100 % 100 / 60.0 +     // MM
                    Math.Abs(DDMMSS) / 10000;                  // DD

            if (DDMMSS < 0)
            {
                return -value;
            }
            else
            {
                return value;
            }
        }

        /// <summary>
        /// Builds signed decimal degrees from whole degrees, a hemisphere string and optional
        /// minutes and seconds. deg is added to the minutes and seconds before the sign is applied,
        /// so it is taken as a magnitude. The result is negative for any nsew that does not start
        /// with "N" or "E", including "S", "W" and an empty string. Example: 45, "S", 30, DBNull
        /// gives 45 + 1800/3600 = 45.5, returned as -45.5.
        /// </summary>
        public static double GetDegree(int deg, string nsew, object _min, object _sec)
        {
            // A value that is neither missing nor the marker is unboxed as int, so a boxed long, a
            // boxed short or a string throws InvalidCastException.
            int min = ((_min is DBNull) || (_min == null) || ((_min is int) && ((int)_min == int.MinValue))) ? DEFAULT_MIN : (int)_min;
            int sec = ((_sec is DBNull) || (_sec == null) || ((_sec is int) && ((int)_sec == int.MinValue))) ? DEFAULT_SEC : (int)_sec;
            // Minutes and seconds are folded into seconds before the division: 30 min and 15 s
            // give 1815/3600 = 0.504166...
            double d = deg + (min * 60 + sec) / 3600.0;
            // StartsWith(string) is case-sensitive and culture-aware, so "n" or "e" gives a
            // negative result. A null nsew throws NullReferenceException.
            if (nsew.StartsWith("N") || nsew.StartsWith("E"))
            {
                return d;
            }
            else
            {
                return 0 - d;
            }
        }


        /// <summary>
        /// Returns whatever _ParseContourFile built, even after errors. That method never returns
        /// null and only appends to sbError, so callers must inspect sbError to know whether the
        /// list is complete.
        /// </summary>
        public static List<ProjectedContour> ParseProjectedContourFile(string fileName, StringBuilder sbError)
        {
            return _ParseContourFile(fileName, sbError);
        }

        /// <summary>
        /// Reuses the projected parser and reads each X as longitude and each Y as latitude in
        /// degrees. It converts only when sbError is still empty afterwards. Any text already in
        /// sbError on entry, or any parse message, therefore makes it return null rather than a
        /// partial list.
        /// </summary>
        public static List<GeoContour> ParseGeoContourFile(string fileName, StringBuilder sbError)
        {
            List<ProjectedContour> pcs = _ParseContourFile(fileName, sbError);
            if (pcs != null && sbError.Length == 0)
            {
                List<GeoContour> gcs = new List<GeoContour>(pcs.Count);
                // The structure is copied one to one: each projected contour, part and point
                // becomes a geographic one in the same order.
                foreach (var pc in pcs)
                {
                    List<GeoContourPart> parts = new List<GeoContourPart>(pc.Parts.Count);
                    foreach (var pp in pc.Parts)
                    {
                        List<GeoPoint> gpts = new List<GeoPoint>(pp.Points.Count);
                        foreach (var pt in pp.Points)
                        {
                            gpts.Add(GeoPoint.FromDegrees(pt.X, pt.Y));
                        }
                        GeoContourPart gp = new GeoContourPart();
                        gp.Points = gpts;
                        parts.Add(gp);
                    }
                    GeoContour gc = new GeoContour();
                    gc.Parts = parts;
                    gcs.Add(gc);
                }
                return gcs;
            }
            return null;
        }


        /// <summary>
        /// Reads the whole file and delegates to the content overload. ReadAllText uses
        /// Encoding.Default only when the file has no byte-order mark. The content overload catches
        /// its own exceptions, so this catch mainly sees the file read. On such a failure the
        /// message and any inner message go to sbError, and null is returned instead of a list.
        /// </summary>
        public static List<GeoContourWithBearing> ParseGeoContourFileWithBearing(string fileName, StringBuilder sbError, bool ignoreDuplicateEndingPointWithZeroBearing = false)
        {
            List<GeoContourWithBearing> wcs = null;
            try
            {
                string content = System.IO.File.ReadAllText(fileName, Encoding.Default);
                wcs = ParseGeoContourFileWithBearing(content, fileName, sbError, ignoreDuplicateEndingPointWithZeroBearing);
            }
            catch (Exception e)
            {
                sbError.AppendLine("Exception: ");
                sbError.AppendLine(e.Message);
                if (e.InnerException != null)
                {
                    sbError.AppendLine("Inner exception:");
                    sbError.AppendLine(e.InnerException.Message);
                }
            }
            return wcs;
        }

        /// <summary>
        /// Parses contour text. "nb_points=M" lines open a part and state its point count.
        /// "nb_parts=N" lines say how many of the following nb_points groups form one contour.
        /// Other lines are "longitude;latitude;bearing" in degrees. Three passes over the lines
        /// collect nb_parts, then nb_points, then the points, each keyed by zero-based line index.
        /// Problems are appended to sbError, and the contours built so far are returned, never
        /// null.
        /// </summary>
        public static List<GeoContourWithBearing> ParseGeoContourFileWithBearing(string content, string fileName, StringBuilder sbError, bool ignoreDuplicateEndingPointWithZeroBearing = false)
        {
            List<GeoContourWithBearing> wcs = new List<GeoContourWithBearing>();
            try
            {
                // Splitting on both characters with RemoveEmptyEntries treats CRLF as one break
                // but also drops blank lines. The indexes used in messages therefore count only
                // non-empty lines, and each reported line number is that index plus one.
                string[] records = content.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);

                // Keys are line indexes, so SortedList order is file order. During the third pass
                // the last entry of points is always the part being filled.
                SortedList<int, int> nbparts = new SortedList<int, int>();
                SortedList<int, int> nbpoints = new SortedList<int, int>();
                SortedList<int, List<GeoPointWithBearing>> points = new SortedList<int, List<GeoPointWithBearing>>();

                for (int i = 0; i < records.Length; i++)
                {
                    if (!string.IsNullOrWhiteSpace(records[i]))
                    {
                        // The header name is matched by prefix only. The text after the first '='
                        // is parsed; when there is no '=', IndexOf returns -1, so the whole line
                        // is parsed, fails int.Parse and is reported.
                        if (records[i].StartsWith("nb_parts"))
                        {
                            try
                            {
                                int nbparts1 = int.Parse(records[i].Substring(records[i].IndexOf('=') + 1));
                                // Zero or negative counts are reported and left out of nbparts, so
                                // that header plays no part when contours are grouped later.
                                if (nbparts1 > 0)
                                {
                                    nbparts.Add(i, nbparts1);
                                }
                                else
                                {
                                    sbError.AppendLine("nb_parts is zero or negative at line: " + (i + 1) + " in file: " + fileName);
                                }
                            }
                            catch (Exception e)
                            {
                                sbError.AppendLine("nb_parts is not an integer at line: " + (i + 1) + " in file: " + fileName);
                                sbError.AppendLine(e.Message);
                            }
                        }
                    }
                }

                for (int i = 0; i < records.Length; i++)
                {
                    if (!string.IsNullOrWhiteSpace(records[i]))
                    {
                        if (records[i].StartsWith("nb_points"))
                        {
                            try
                            {
                                int nbpoints1 = int.Parse(records[i].Substring(records[i].IndexOf('=') + 1));
                                // A rejected nb_points header is left out here but still opens a
                                // point list in the third pass. The number of point lists and the
                                // number of counts then differ, and the check after that pass
                                // throws.
                                if (nbpoints1 > 0)
                                {
                                    nbpoints.Add(i, nbpoints1);
                                }
                                else
                                {
                                    sbError.AppendLine("nb_points is zero or negative at line: " + (i + 1) + " in file: " + fileName);
                                }
                            }
                            catch (Exception e)
                            {
                                sbError.AppendLine("nb_points is not an integer at line: " + (i + 1) + " in file: " + fileName);
                                sbError.AppendLine(e.Message);
                            }
                        }
                    }
                }
                // fwd stays false until the first nb_points line, so data lines before it are
                // ignored without any message.
                bool fwd = false;
                for (int i = 0; i < records.Length; i++)
                {
                    if (!string.IsNullOrWhiteSpace(records[i]))
                    {
                        if (records[i].StartsWith("nb_points"))
                        {
                            // Opens the point list for this header even when its count was
                            // rejected in the second pass.
                            points.Add(i, new List<GeoPointWithBearing>());
                            fwd = true;
                        }
                        else if (records[i].StartsWith("nb_parts"))
                        {
                            // do nothing
                        }
                        else
                        {
                            if (fwd)
                            {
                                // Exactly three ';'-separated fields are required. Any other count
                                // is reported for that line, and the line is skipped.
                                string[] p = records[i].Split(new char[] { ';' });
                                if (p.Length == 3)
                                {
                                    double lon1 = 0;
                                    double lat1 = 0;
                                    double azm2 = 0;

                                    try
                                    {
                                        lon1 = MathUtils.ParseAnyDecimalSeparator(p[0]);
                                        lat1 = MathUtils.ParseAnyDecimalSeparator(p[1]);
                                        azm2 = MathUtils.ParseAnyDecimalSeparator(p[2]);

                                        // This is the list opened by the most recent nb_points
                                        // line, because lists are added in line order.
                                        List<GeoPointWithBearing> pts = points.Values[points.Count - 1];

                                        bool fine;
                                        // A point equal to the last point or to the first point of
                                        // its part is a duplicate. Comparing with the first point
                                        // means a ring written closed, e.g. A, B, C, A, has its
                                        // final A refused. It is reported, or dropped when
                                        // ignoreDuplicateEndingPointWithZeroBearing is set and its
                                        // bearing is 0.
                                        if (pts.Count == 0)
                                        {
                                            fine = true;
                                        }
                                        else
                                        {
                                            if ((pts[pts.Count - 1].LongitudeAsDegrees == lon1) && (pts[pts.Count - 1].LatitudeAsDegrees == lat1))
                                            {
                                                fine = false;
                                            }
                                            else if ((pts[0].LongitudeAsDegrees == lon1) && (pts[0].LatitudeAsDegrees == lat1))
                                            {
                                                fine = false;
                                            }
                                            else
                                            {
                                                fine = true;
                                            }
                                        }

                                        // A duplicate throws into the catch below, which records
                                        // it as a "cannot parse line" message and goes on reading.
                                        if (!fine)
                                        {
                                            if (!ignoreDuplicateEndingPointWithZeroBearing)
                                            {
                                                throw new ApplicationException("duplicate point in file at line " + (i + 1));
                                            }
                                            else
                                            {
                                                // Only a zero-bearing duplicate may be dropped; with
                                                // any other bearing the line is still reported.
                                                if (azm2 != 0)
                                                {
                                                    throw new ApplicationException("cannot ignore duplicate point in file at line " + (i + 1));
                                                }
                                                else
                                                {
                                                    nbpoints[nbpoints.Keys[nbpoints.Count - 1]] = nbpoints[nbpoints.Keys[nbpoints.Count - 1]] - 1;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Each accepted point is tagged
                                            // PointOrigin.FromSource. DecreaseResolution later
                                            // uses that tag to tell file points from inserted
                                            // ones.
                                            pts.Add(GeoPointWithBearing.FromDegrees(lon1, lat1, azm2, PointOrigin.FromSource));
                                        }
                                    }
                                    catch (Exception e)
                                    {
                                        // Parse failures and duplicates from the try above end up
                                        // here. The line is skipped, and the following lines are
                                        // still read.
                                        sbError.AppendLine("cannot parse line: " + records[i] + " at line " + (i + 1) + " in file: " + fileName + ": " + e.Message);
                                    }
                                }
                                else
                                {
                                    sbError.AppendLine("cannot parse line: " + records[i] + " at line " + (i + 1) + " in file: " + fileName);
                                }
                            }
                        }
                    }
                }

                // The counts differ only when some nb_points header was rejected in the second
                // pass. The exception carries the default message, and the outer catch turns it
                // into an "Exception:" entry, ending the parse with no contours.
                if (points.Count != nbpoints.Count)
                {
                    throw new ApplicationException();
                }

                // g walks the nb_points headers, and so their point lists, in file order. It is
                // reused for the final assembly.
                int g = 0;
                // With one nb_parts per nb_points, every header must say 1. A larger value is
                // reported here, and the assembly then runs out of point lists; the outer catch
                // records that exception too.
                if (nbpoints.Count == nbparts.Count)
                {
                    foreach (var nbIt in nbparts)
                    {
                        if (nbIt.Value != 1)
                        {
                            sbError.AppendLine("illegal number of contour parts in file: " + fileName + " at line: " + nbIt.Key);
                        }
                    }
                }
                else
                {
                    // special processing to detect missing criteria

                    if (nbparts.Count > nbpoints.Count)
                    {
                        // More nb_parts tags than parts. Because each kept value is at least 1,
                        // the assembly below again runs past the point lists, and the outer catch
                        // records the resulting exception.
                        sbError.AppendLine("too many nb_parts tags in file: " + fileName);
                    }
                    else
                    {
                        // No nb_parts at all: each part becomes a contour of its own.
                        if (nbparts.Count == 0)
                        {
                            foreach (int t in nbpoints.Keys)
                            {
                                nbparts.Add(t, 1);
                            }
                            // nbpoints.Count should OK now
                        }
                        else
                        {
                            // Sum of the stated part counts. When it equals the number of
                            // nb_points headers, the stated grouping is used unchanged; e.g. a
                            // single nb_parts=2 with two nb_points headers gives one two-part
                            // contour.
                            int sumOfNbcriteria = 0;
                            foreach (var nbcriterion in nbparts.Values)
                            {
                                sumOfNbcriteria += nbcriterion;
                            }
                            // More parts are claimed than exist. The message is added, and the
                            // assembly below runs out of point lists; the outer catch records that
                            // exception as well.
                            if (sumOfNbcriteria > nbpoints.Count)
                            {
                                sbError.AppendLine("the total of values from nb_parts tags is more than the number of nb_points tags in file: " + fileName);
                            }
                            else if (sumOfNbcriteria < nbpoints.Count)
                            {
                                // nbparts and nbpoints are the keys to the point indexes

                                SortedList<int, int> _nbparts = nbparts;
                                nbparts = new SortedList<int, int>();

                                // step 1. insert nb_parts = 1 for missing entries at beg and adjust index g
                                for (; g < nbpoints.Count; g++)
                                {
                                    // Step 1 reads _nbparts.Keys[0], which exists because the case
                                    // with no nb_parts was handled above.
                                    if (nbpoints.Keys[g] < _nbparts.Keys[0])
                                    {
                                        nbparts.Add(nbpoints.Keys[g], 1);
                                    }
                                    else
                                    {
                                        break;
                                    }
                                }
                                // step 2. iterate through nb_parts, add nb_parts = 1 entries where missing and adjust index g
                                for (int h = 0; h < _nbparts.Count; h++)
                                {
                                    // Headers between the previous nb_parts group and this
                                    // nb_parts line become single-part contours.
                                    while (g < nbpoints.Count && nbpoints.Keys[g] < _nbparts.Keys[h])
                                    {
                                        nbparts.Add(nbpoints.Keys[g], 1);
                                        g++;
                                    }
                                    // This nb_parts line claims the next Values[h] headers,
                                    // wherever they lie in the file.
                                    g += _nbparts.Values[h];
                                }

                                // step 3. insert nb_parts = 1 for remaining missing entries at end
                                for (; g < nbpoints.Count; g++)
                                {
                                    nbparts.Add(nbpoints.Keys[g], 1);
                                }

                                // The original entries are merged back. Keys cannot collide,
                                // because every key is the line index of a different header.
                                foreach (var nbs in _nbparts)
                                {
                                    nbparts.Add(nbs.Key, nbs.Value);
                                }

                                int nbcsum = 0;
                                foreach (var c in nbparts.Values)
                                {
                                    nbcsum += c;
                                }
                                // Sanity check: after filling, the group sizes must account for
                                // every nb_points header exactly once.
                                if (nbpoints.Count != nbcsum)
                                {
                                    throw new ApplicationException("logic didn't work");
                                }
                            }
                        }
                    }
                }
                // Assembly walks nbparts in line order, and each group takes the next parts.Value
                // point lists. Contours and parts therefore come out in file order.
                g = 0;
                foreach (var parts in nbparts)
                {
                    GeoContourWithBearing wc = new GeoContourWithBearing();
                    List<GeoContourPartWithBearing> wparts = new List<GeoContourPartWithBearing>();
                    for (int j = 0; j < parts.Value; j++)
                    {
                        GeoContourPartWithBearing wp = new GeoContourPartWithBearing();
                        wp.Points = points.Values[g];
                        wparts.Add(wp);

                        // The stated count is compared before the closing-point check below, so it
                        // counts every point the file supplied for the part.
                        if (wp.Points.Count != nbpoints.Values[g])
                        {
                            sbError.AppendLine("stated and actual number of points are different at line " + (nbpoints.Keys[g] + 1) + " in file: " + fileName);
                        }

                        // An empty part makes this indexing throw. The outer catch records it, and
                        // the contours completed before it are still returned.
                        if ((wp.Points[0].LongitudeAsDegrees == wp.Points[wp.Points.Count - 1].LongitudeAsDegrees) &&
                            (wp.Points[0].LatitudeAsDegrees == wp.Points[wp.Points.Count - 1].LatitudeAsDegrees))
                        {
                            // pop the last duplicate
                            wp.Points.RemoveAt(wp.Points.Count - 1);
                        }

                        // A part with fewer than three points is reported but still kept in the
                        // result.
                        if (wp.Points.Count < 3)
                        {
                            sbError.AppendLine("fewer than 3 points in contour part at line " + (nbpoints.Keys[g] + 1) + " in file: " + fileName);
                        }

                        g++;
                    }
                    wc.Parts = wparts;
                    wcs.Add(wc);
                }

            }
            catch (Exception e)
            {
                // Every exception from the parse lands here with its message and one level of
                // inner message. wcs keeps the contours completed before it.
                sbError.AppendLine("Exception: ");
                sbError.AppendLine(e.Message);
                if (e.InnerException != null)
                {
                    sbError.AppendLine("Inner exception:");
                    sbError.AppendLine(e.InnerException.Message);
                }
            }

            return wcs;
        }

        /// <summary>
        /// Projected counterpart of the bearing parser. It uses the same header passes and
        /// grouping, but data lines are "X;Y", and neither duplicates nor a closing point are
        /// checked or removed. It reads the file itself, so an I/O failure is reported like a parse
        /// exception and an empty list is returned.
        /// </summary>
        private static List<ProjectedContour> _ParseContourFile(string fileName, StringBuilder sbError)
        {
            List<ProjectedContour> pcs = new List<ProjectedContour>();
            try
            {
                string content = System.IO.File.ReadAllText(fileName, Encoding.Default);
                string[] records = content.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);

                SortedList<int, int> nbparts = new SortedList<int, int>();
                SortedList<int, int> nbpoints = new SortedList<int, int>();
                SortedList<int, List<ProjectedPoint>> points = new SortedList<int, List<ProjectedPoint>>();

                // First pass: nb_parts headers are collected by line index under the same rules as
                // in the bearing parser.
                for (int i = 0; i < records.Length; i++)
                {
                    if (!string.IsNullOrWhiteSpace(records[i]))
                    {
                        if (records[i].StartsWith("nb_parts"))
                        {
                            try
                            {
                                int nbparts1 = int.Parse(records[i].Substring(records[i].IndexOf('=') + 1));
                                if (nbparts1 <= 0)
                                {
                                    sbError.AppendLine("nb_parts is zero or negative at line: " + (i + 1) + " in file: " + fileName);
                                }
                                else
                                {
                                    nbparts.Add(i, nbparts1);
                                }
                            }
                            catch (Exception e)
                            {
                                sbError.AppendLine("nb_parts is not an integer at line: " + (i + 1) + " in file: " + fileName);
                                sbError.AppendLine(e.Message);
                            }
                        }
                    }
                }
                for (int i = 0; i < records.Length; i++)
                {
                    if (!string.IsNullOrWhiteSpace(records[i]))
                    {
                        if (records[i].StartsWith("nb_points"))
                        {
                            try
                            {
                                int nbpoints1 = int.Parse(records[i].Substring(records[i].IndexOf('=') + 1));
                                if (nbpoints1 <= 0)
                                {
                                    sbError.AppendLine("nb_points is zero or negative at line: " + (i + 1) + " in file: " + fileName);
                                }
                                else
                                {
                                    nbpoints.Add(i, nbpoints1);
                                }
                            }
                            catch (Exception e)
                            {
                                sbError.AppendLine("nb_points is not an integer at line: " + (i + 1) + " in file: " + fileName);
                                sbError.AppendLine(e.Message);
                            }
                        }
                    }
                }
                // Third pass: data lines before the first nb_points line are skipped without a
                // message.
                bool fwd = false;
                for (int i = 0; i < records.Length; i++)
                {
                    if (!string.IsNullOrWhiteSpace(records[i]))
                    {
                        if (records[i].StartsWith("nb_points"))
                        {
                            points.Add(i, new List<ProjectedPoint>());
                            fwd = true;
                        }
                        else if (records[i].StartsWith("nb_parts"))
                        {
                            // do nothing
                        }
                        else
                        {
                            if (fwd)
                            {
                                string[] p = records[i].Split(new char[] { ';' });
                                // Exactly two fields are required; other lines are reported and
                                // skipped.
                                if (p.Length != 2)
                                {
                                    sbError.AppendLine("cannot parse line: " + records[i] + " at line " + (i + 1) + " in file: " + fileName);
                                }
                                else
                                {
                                    double x = 0;
                                    double y = 0;
                                    try
                                    {
                                        x = MathUtils.ParseAnyDecimalSeparator(p[0]);
                                        y = MathUtils.ParseAnyDecimalSeparator(p[1]);
                                        // The point goes to the part opened by the latest
                                        // nb_points line. A parse failure is caught without its
                                        // exception text.
                                        points.Values[points.Count - 1].Add(new ProjectedPoint(x, y, PointOrigin.FromSource));
                                    }
                                    catch
                                    {
                                        sbError.AppendLine("cannot parse line: " + records[i] + " at line " + (i + 1) + " in file: " + fileName);
                                    }
                                }
                            }
                        }
                    }
                }

                // As in the bearing parser, a rejected nb_points header leaves its point list
                // without a count, and the parse ends here through the outer catch.
                if (points.Count != nbpoints.Count)
                {
                    throw new ApplicationException();
                }

                int g = 0;
                if (nbpoints.Count == nbparts.Count)
                {
                    foreach (var nbIt in nbparts)
                    {
                        if (nbIt.Value != 1)
                        {
                            sbError.AppendLine("illegal number of contour parts in file: " + fileName + " at line: " + nbIt.Key);
                        }
                    }
                }
                else
                {
                    // special processing to detect missing criteria

                    if (nbparts.Count > nbpoints.Count)
                    {
                        sbError.AppendLine("too many nb_parts tags in file: " + fileName);
                    }
                    else
                    {
                        // Missing grouping is filled in as in the bearing parser: with no nb_parts
                        // at all, each nb_points header becomes a single-part contour.
                        if (nbparts.Count == 0)
                        {
                            foreach (int i in nbpoints.Keys)
                            {
                                nbparts.Add(i, 1);
                            }
                            // nbpoints.Count should OK now
                        }
                        else
                        {
                            int sumOfNbcriteria = 0;
                            foreach (var nbcriterion in nbparts.Values)
                            {
                                sumOfNbcriteria += nbcriterion;
                            }
                            if (sumOfNbcriteria > nbpoints.Count)
                            {
                                sbError.AppendLine("the total of values from nb_parts tags is more than the number of nb_points tags in file: " + fileName);
                            }
                            else if (sumOfNbcriteria < nbpoints.Count)
                            {
                                // nbparts and nbpoints are the keys to the point indexes

                                SortedList<int, int> _nbparts = nbparts;
                                nbparts = new SortedList<int, int>();

                                // step 1. insert nb_parts = 1 for missing entries at beg and adjust index g
                                for (; g < nbpoints.Count; g++)
                                {
                                    if (nbpoints.Keys[g] < _nbparts.Keys[0])
                                    {
                                        nbparts.Add(nbpoints.Keys[g], 1);
                                    }
                                    else
                                    {
                                        break;
                                    }
                                }
                                // step 2. iterate through nb_parts, add nb_parts = 1 entries where missing and adjust index g
                                for (int h = 0; h < _nbparts.Count; h++)
                                {
                                    while (g < nbpoints.Count && nbpoints.Keys[g] < _nbparts.Keys[h])
                                    {
                                        nbparts.Add(nbpoints.Keys[g], 1);
                                        g++;
                                    }
                                    g += _nbparts.Values[h];
                                }

                                // step 3. insert nb_parts = 1 for remaining missing entries at end
                                for (; g < nbpoints.Count; g++)
                                {
                                    nbparts.Add(nbpoints.Keys[g], 1);
                                }

                                foreach (var nbs in _nbparts)
                                {
                                    nbparts.Add(nbs.Key, nbs.Value);
                                }
                                int nbpartSum = 0;
                                foreach (var c in nbparts.Values)
                                {
                                    nbpartSum += c;
                                }
                                if (nbpoints.Count != nbpartSum)
                                {
                                    throw new ApplicationException("logic didn't work");
                                }
                            }
                        }
                    }
                }
                // The assembly takes the point lists in file order, nbparts entry by nbparts
                // entry, exactly as in the bearing parser.
                g = 0;
                foreach (var parts in nbparts)
                {
                    ProjectedContour pc = new ProjectedContour();
                    List<ProjectedContourPart> wparts = new List<ProjectedContourPart>();
                    for (int j = 0; j < parts.Value; j++)
                    {
                        ProjectedContourPart wp = new ProjectedContourPart();
                        wp.Points = points.Values[g];
                        wparts.Add(wp);

                        // Unlike the bearing parser, the three-point check runs only when the
                        // stated and actual counts agree, so a short part with a wrong count gets
                        // one message.
                        if (wp.Points.Count != nbpoints.Values[g])
                        {
                            sbError.AppendLine("stated and actual number of points are different at line " + (nbpoints.Keys[g] + 1) + " in file: " + fileName);
                        }
                        else if (wp.Points.Count < 3)
                        {
                            sbError.AppendLine("fewer than 3 points in contour part at line " + (nbpoints.Keys[g] + 1) + " in file: " + fileName);
                        }

                        g++;
                    }
                    pc.Parts = wparts;
                    pcs.Add(pc);
                }

            }
            catch (Exception e)
            {
                // pcs keeps the contours completed before the exception.
                sbError.AppendLine("Exception: ");
                sbError.AppendLine(e.Message);
                if (e.InnerException != null)
                {
                    sbError.AppendLine("Inner exception:");
                    sbError.AppendLine(e.InnerException.Message);
                }
            }

            return pcs;
        }

        /// <summary>
        /// Writes each contour's own ToString output on its own line. An empty sequence gives an
        /// empty string.
        /// </summary>
        public static string ToString(IEnumerable<GeoContour> cs)
        {
            StringBuilder sb = new StringBuilder();
            foreach (var c in cs)
            {
                sb.AppendLine(c.ToString());
            }

            return sb.ToString();
        }

        /// <summary>
        /// Same line-per-contour layout for contours with bearings.
        /// </summary>
        public static string ToString(IEnumerable<GeoContourWithBearing> cs)
        {
            StringBuilder sb = new StringBuilder();
            foreach (var c in cs)
            {
                sb.AppendLine(c.ToString());
            }
            return sb.ToString();
        }

        public static string ToString(IEnumerable<ProjectedContour> cs)
        {
            StringBuilder sb = new StringBuilder();
            foreach (var c in cs)
            {
                sb.AppendLine(c.ToString());
            }
            return sb.ToString();
        }

        public static string ToString(IEnumerable<WideGeoContourSansBearing> cs)
        {
            StringBuilder sb = new StringBuilder();
            foreach (var c in cs)
            {
                sb.AppendLine(c.ToString());
            }
            return sb.ToString();
        }

        /// <summary>
        /// Shorthand with a longitude offset of zero.
        /// </summary>
        public static List<ProjectedContour> ConvertToProjectedForUnprojectedDisplay(List<GeoContour> geoContours)
        {
            return ConvertToProjectedForUnprojectedDisplay(geoContours, 0);
        }

        /// <summary>
        /// Copies geographic rings into projected ones for display in plain degrees, with no
        /// projection formula. X is longitude plus offsetDegForLongitude and Y is latitude; e.g. an
        /// offset of 360 turns -170, 10 into X 190, Y 10. A null input yields an empty list. New
        /// points are tagged PointOrigin.Unknown.
        /// </summary>
        public static List<ProjectedContour> ConvertToProjectedForUnprojectedDisplay(List<GeoContour> geoContours, double offsetDegForLongitude)
        {
            if (geoContours == null)
            {
                return new List<ProjectedContour>();
            }
            else
            {
                List<ProjectedContour> projectedContours = new List<ProjectedContour>(geoContours.Count);
                foreach (var geoContour in geoContours)
                {
                    List<ProjectedContourPart> projectedParts = new List<ProjectedContourPart>(geoContour.Parts.Count);
                    foreach (var geoPart in geoContour.Parts)
                    {
                        List<ProjectedPoint> projectedPoints = new List<ProjectedPoint>(geoPart.Points.Count);
                        foreach (var geoPoint in geoPart.Points)
                        {
                            projectedPoints.Add(new ProjectedPoint(geoPoint.LongitudeAsDegrees + offsetDegForLongitude, geoPoint.LatitudeAsDegrees, PointOrigin.Unknown));
                        }
                        ProjectedContourPart pcpart = new ProjectedContourPart();
                        pcpart.Points = projectedPoints;
                        projectedParts.Add(pcpart);
                    }
                    ProjectedContour projectedContour = new ProjectedContour();
                    projectedContour.Parts = projectedParts;
                    projectedContours.Add(projectedContour);
                }
                return projectedContours;
            }
        }

        // positive is anticlockwise
        public static double GetAreaSigned(List<GeoPointWithBearing> _list, bool isATA = false)
        {
            if (_list == null || _list.Count < 3)
            {
                throw new ArgumentException("Cannot evaluate point order for less than 3 points");
            }

            List<WideGeoPointWithBearing> list = new List<WideGeoPointWithBearing>();
            CheckForDateLineCrossingAndMakeBigExtentIfNecessary(_list, list, isATA);
            return GetAreaSigned<WideGeoPointWithBearing>(list);
        }

        /// <summary>
        /// Sums the signed areas of all parts, so parts wound in opposite directions subtract. The
        /// points are already wide, so no date-line step is applied.
        /// </summary>
        public static double GetArea(WideGeoContourSansBearing widecontour)
        {
            double areaOfPolygon = 0;
            foreach (var widePart in widecontour.Parts)
            {
                areaOfPolygon += GetAreaSigned(widePart.Points);
            }
            return areaOfPolygon;
        }

        // positive is anticlockwise
        private static double GetAreaSigned<T>(List<T> _list) where T : ProjectedPoint
        {
            // Working on a new list keeps the appended closing point out of the caller's list.
            List<ProjectedPoint> list = new List<ProjectedPoint>(_list);

            if ((list[0].X != list[list.Count - 1].X) || (list[0].Y != list[list.Count - 1].Y))
            {
                list.Add(list[0]);
            }
            else
            {
                throw new ArgumentException("list already has the same point at both ends");
            }

            double area = 0;
            for (int i = 0; i < list.Count - 1; i++)
            {
                area += list[i].X * list[i + 1].Y - list[i + 1].X * list[i].Y;
            }

            area /= 2;
            return area;
        }

        /// <summary>
        /// A zero area counts as clockwise. The area is computed before the pole test, so date-line
        /// errors surface first. A ring judged to contain a pole throws instead of returning.
        /// </summary>
        public static bool IsClockwise(List<GeoPointWithBearing> list, bool isATA)
        {
            bool clockwise = GetAreaSigned(list, isATA) <= 0;
            if (IsPoleInside(list))
            {
                throw new ApplicationException("does contour include one of the poles?");
            }
            return clockwise;
        }

        /// <summary>
        /// Makes list clockwise in place: it reverses the list when IsClockwise says it is not
        /// clockwise, and returns true only when it reversed. Only the order changes; the point
        /// objects, including any stored bearing, stay as they were. An empty list throws on
        /// list[0].
        /// </summary>
        public static bool ReorientClockwise<T>(List<T> list, bool isATA = false) where T : GeoPoint
        {
            List<GeoPointWithBearing> dtlist = null;
            // If the first element carries a bearing, the stored bearings of all elements are used
            // as they are. Otherwise bearings are computed from the geometry.
            if (list[0] is GeoPointWithBearing)
            {
                dtlist = new List<GeoPointWithBearing>(list.Select(p => p as GeoPointWithBearing));
            }
            else
            {
                dtlist = ConvertToGeoPointWithBearing<T>(list);
            }

            if (!IsClockwise(dtlist, isATA))
            {
                list.Reverse();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Gives each point the azimuth from it to the next point, wrapping from the last point to
        /// the first, as returned by IdwmUtil.GEOPPDA. A ring written closed has its repeated last
        /// point dropped, so A, B, C, A yields A→B, B→C, C→A, and the output is always open. New
        /// points are tagged FromSource. An empty list throws on list[0].
        /// </summary>
        public static List<GeoPointWithBearing> ConvertToGeoPointWithBearing<T>(List<T> list) where T : GeoPoint
        {
            List<GeoPointWithBearing> dtlist = new List<GeoPointWithBearing>(list.Count);
            int idx;
            bool cyclical = false;
            if (list[0].LongitudeAsDegrees == list[list.Count - 1].LongitudeAsDegrees && list[0].LatitudeAsDegrees == list[list.Count - 1].LatitudeAsDegrees)
            {
                cyclical = true;
            }
            int len = cyclical ? list.Count - 1 : list.Count;
            for (int i = 0; i < len; i++)
            {
                // With a single point, the modulo gives idx 0, so the point is paired with itself.
                idx = (i + 1) % len;

                T p1 = list[i];
                T p2 = list[idx];

                double azm2;
                double distance;

                IdwmUtil.GEOPPDA(p1.LongitudeAsRadians, p1.LatitudeAsRadians, p2.LongitudeAsRadians, p2.LatitudeAsRadians, out distance, out azm2);
                dtlist.Add(GeoPointWithBearing.FromDegrees(p1.LongitudeAsDegrees, p1.LatitudeAsDegrees, azm2, PointOrigin.FromSource));
            }

            return dtlist;
        }

        /// <summary>
        /// Decides whether a ring encloses a pole from the length-weighted mean of its stored
        /// bearings, each weighted by the distance from that point to the next. Example: legs of
        /// length 3 and 1 with bearings 80 and 100 give (240 + 100) / 4 = 85, which is below 90, so
        /// the answer is true. A mean that rounds to between 90 and 270 inclusive gives false.
        /// </summary>
        private static bool IsPoleInside(List<GeoPointWithBearing> list)
        {
            double minLat = double.MaxValue;
            double maxLat = double.MinValue;
            double weightedTotal = 0;
            double sumOfWeights = 0;

            if (list == null || list.Count < 3)
            {
                throw new ArgumentException("cannot close contour");
            }
            for (int i = 0; i < list.Count; i++)
            {
                double dist = 0;
                double azm2 = 0;

                GeoPointWithBearing p1 = list[i];
                GeoPointWithBearing p2 = (i == list.Count - 1) ? list[0] : list[i + 1];


                minLat = Math.Min(minLat, p1.LatitudeAsDegrees);
                maxLat = Math.Max(maxLat, p1.LatitudeAsDegrees);

                IdwmUtil.GEOPPDA(p1.LongitudeAsRadians, p1.LatitudeAsRadians, p2.LongitudeAsRadians, p2.LatitudeAsRadians,
                    out dist, out azm2);
                weightedTotal += dist * list[i].BearingInDegrees;
                sumOfWeights += dist;
            }
            // A ring with a total length under 0.1 that stays more than a degree from both poles
            // is answered false without the mean. A zero total near a pole divides by zero; the
            // resulting NaN fails both comparisons, so the answer is false.
            if (sumOfWeights < 0.1 && minLat > -89 && maxLat < 89)
            {
                return false;
            }


            double weightedMean = weightedTotal / sumOfWeights;
            if ((Math.Round(weightedMean, 1) < 90) || (Math.Round(weightedMean, 1) > 270))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Writes one ring to plistOut in wide coordinates and returns whether it crosses the ±180
        /// meridian. A first pass validates longitudes and feeds each segment's date-line event to
        /// the Handle* methods, which find the crossings and one eastward crossing. If there is a
        /// crossing, a second pass restarts the ring at that crossing's start point. Through the
        /// DetermineShift* methods it adds 360 to the points lying past the line, so longitudes run
        /// continuously beyond 180. Without a crossing, the points are copied unchanged.
        /// </summary>
        internal static bool CheckForDateLineCrossingAndMakeBigExtentIfNecessary(List<GeoPointWithBearing> list, List<WideGeoPointWithBearing> plistOut, bool isATA)
        {
            bool hasCrossing = false;
            // lastCrossing holds the latest date-line event of any kind; lastFullCrossing holds
            // the direction of the latest full crossing. Both carry over from segment to segment
            // around the whole ring.
            DateLineCrossingType lastCrossing = DateLineCrossingType.None;
            DateLineFullCrossingType lastFullCrossing = DateLineFullCrossingType.None;
            // Index of the first segment that completes an eastward crossing. The second pass
            // starts right after it.
            int idxOfOneEastwardCrossingSegment = -1;

            // Records which spelling of the line, +180 or -180, the ring uses.
            bool straddleEast = false;
            bool straddleWest = false;
            for (int i = 0; i < list.Count; i++)
            {
                GeoPointWithBearing fromP = list[i];
                // The last point pairs with the first, so the closing segment is checked as well.
                GeoPointWithBearing toP = (i == list.Count - 1) ? list[0] : list[i + 1];

                // A segment jumping directly between 180 and -180 is allowed only when isATA is
                // set.
                if (((fromP.LongitudeAsDegrees == 180) && (toP.LongitudeAsDegrees == -180)) || (fromP.LongitudeAsDegrees == -180) && (toP.LongitudeAsDegrees == 180))
                {
                    if (!isATA)
                    {
                        throw new ArgumentException("illegal use of 180/-180 longitude");
                    }
                }

                // Input must be in plain geographic range; longitudes beyond ±180, as in wide
                // points, throw.
                if ((fromP.LongitudeAsDegrees > 180) || (fromP.LongitudeAsDegrees < -180) || (toP.LongitudeAsDegrees > 180) || (toP.LongitudeAsDegrees < -180))
                {
                    throw new ArgumentException("unexpected longitude");
                }

                // A ring may touch the line as 180 or as -180 but not both. The first one met
                // decides, and the other then throws unless isATA is set. A segment counts when
                // either of its ends lies on the line.
                if (fromP.LongitudeAsDegrees == 180 || toP.LongitudeAsDegrees == 180)
                {
                    if (straddleWest)
                    {
                        if (!isATA)
                        {
                            throw new ArgumentException("must not use both +/- 180, only one can be used, except for ATA");
                        }
                    }
                    else
                    {
                        straddleEast = true;
                    }
                }
                else if (fromP.LongitudeAsDegrees == -180 || toP.LongitudeAsDegrees == -180)
                {
                    if (straddleEast)
                    {
                        if (!isATA)
                        {
                            throw new ArgumentException("must not use both +/- 180, only one can be used, except for ATA");
                        }
                    }
                    else
                    {
                        straddleWest = true;
                    }
                }

                // Bearings strictly between 0 and 180 count as eastward. An eastward segment whose
                // longitude decreases must pass the line: ending at -180 is an arrival, starting
                // at 180 is a departure, and anything else is a full crossing. An eastward segment
                // whose longitude increases only touches the line, when it starts at -180 or ends
                // at 180.
                if ((fromP.BearingInDegrees > 0) && (fromP.BearingInDegrees < 180))
                {
                    if (fromP.LongitudeAsDegrees > toP.LongitudeAsDegrees)
                    {
                        if (toP.LongitudeAsDegrees == -180)
                        {
                            // arriving eastward on line - potential crossing
                            HandleArrivingFromEastward(ref lastCrossing, ref lastFullCrossing, isATA);
                        }
                        else if (fromP.LongitudeAsDegrees == 180)
                        {
                            // departing eastward from line - potential crossing
                            HandleDepartingEastward(ref lastCrossing, ref lastFullCrossing, ref idxOfOneEastwardCrossingSegment, ref hasCrossing, i);
                        }
                        else
                        {
                            // crossing
                            HandleEastwardCrossing(ref lastCrossing, ref lastFullCrossing, ref idxOfOneEastwardCrossingSegment, ref hasCrossing, i);
                        }
                    }
                    else if (fromP.LongitudeAsDegrees == -180)
                    {
                        // departing eastward from line - potential crossing
                        HandleDepartingEastward(ref lastCrossing, ref lastFullCrossing, ref idxOfOneEastwardCrossingSegment, ref hasCrossing, i);
                    }
                    else if (toP.LongitudeAsDegrees == 180)
                    {
                        // arriving eastward on line - potential crossing
                        HandleArrivingFromEastward(ref lastCrossing, ref lastFullCrossing, isATA);
                    }
                }
                else if (fromP.BearingInDegrees > 180)
                {
                    // Bearings above 180 count as westward and mirror the eastward cases. Bearings
                    // of exactly 0 or 180, due north or due south, never produce an event.
                    if (toP.LongitudeAsDegrees > fromP.LongitudeAsDegrees)
                    {
                        if (toP.LongitudeAsDegrees == 180)
                        {
                            // arriving westward on line - potential crossing
                            HandleArrivingFromWestward(ref lastCrossing, ref lastFullCrossing);
                        }
                        else if (fromP.LongitudeAsDegrees == -180)
                        {
                            // departing westward from line  - potential crossing
                            HandleDepartingWestward(ref lastCrossing, ref lastFullCrossing, ref hasCrossing);
                        }
                        else
                        {
                            // crossing
                            HandleWestwardCrossing(ref lastCrossing, ref lastFullCrossing, ref hasCrossing);
                        }
                    }
                    else if (toP.LongitudeAsDegrees == -180)
                    {
                        // arriving westward on line - potential crossing
                        HandleArrivingFromWestward(ref lastCrossing, ref lastFullCrossing);
                    }
                    else if (fromP.LongitudeAsDegrees == 180)
                    {
                        // departing westward from line  - potential crossing
                        HandleDepartingWestward(ref lastCrossing, ref lastFullCrossing, ref hasCrossing);
                    }
                }
            }

            // A ring that crosses only westward sets hasCrossing without recording an eastward
            // index and throws here, because the rewrite below must start at an eastward crossing.
            if (hasCrossing != (idxOfOneEastwardCrossingSegment >= 0))
            {
                throw new ApplicationException("incomplete logic");
            }
            // Example: 170,10 → -170,10 → -170,0 → 170,0. The first segment heads east while its
            // longitude falls from 170 to -170, an eastward crossing at index 0. The third
            // segment, bearing 270, rises from -170 to 170, a westward crossing. idxshift is 1, 2,
            // 3, 0, and the output is 170,10; 190,10; 190,0; 170,0.
            if (hasCrossing)
            {
                int eastwardCrossings = 0;
                int westwardCrossings = 0;

                foreach (var point in list)
                {
                    // A crossing ring may not run along the line: a point on ±180 with bearing 0
                    // or 180 throws.
                    if ((point.LongitudeAsDegrees == -180) || (point.LongitudeAsDegrees == 180))
                    {
                        if (point.BearingInDegrees == 0 || point.BearingInDegrees == 180)
                        {
                            throw new ApplicationException("not ready for segments on dateline");
                        }
                    }
                }

                // idxshift lists the indexes starting just after the start of the eastward
                // crossing segment and ending with that start. With 5 points and the crossing at
                // 2, it is 3, 4, 0, 1, 2. Its last entry is the crossing's start point, and its
                // first entry is the point past the line.
                List<int> idxshift = new List<int>(list.Count);
                for (int i = idxOfOneEastwardCrossingSegment + 1; i < list.Count; i++)
                {
                    idxshift.Add(i);
                }

                for (int i = 0; i <= idxOfOneEastwardCrossingSegment; i++)
                {
                    idxshift.Add(i);
                }

                // The crossing's start point goes first in the output, unshifted unless it sits at
                // -180, which becomes 180 in the wide frame. Its position also sets the crossing
                // state the second pass starts from.
                GeoPointWithBearing casepoint = list[idxshift[idxshift.Count - 1]];
                if (casepoint.BearingInDegrees > 0 && casepoint.BearingInDegrees < 180) // arriving from east
                {
                    if (casepoint.LongitudeAsDegrees == -180)
                    {
                        lastCrossing = DateLineCrossingType.DepartingEastward;
                        plistOut.Insert(0, new WideGeoPointWithBearing(casepoint.LongitudeAsDegrees + 360, casepoint.LatitudeAsDegrees, casepoint.BearingInDegrees, PointOrigin.FromSource));
                    }
                    else
                    {
                        if (casepoint.LongitudeAsDegrees == 180)
                        {
                            lastCrossing = DateLineCrossingType.DepartingEastward;
                        }
                        else
                        {
                            // A real crossing from west of the line counts as one eastward
                            // crossing for CheckCrossingsDiff.
                            lastCrossing = DateLineCrossingType.EastwardCrossing;
                            eastwardCrossings++;
                        }
                        plistOut.Insert(0, new WideGeoPointWithBearing(casepoint.LongitudeAsDegrees, casepoint.LatitudeAsDegrees, casepoint.BearingInDegrees, PointOrigin.FromSource));
                    }
                }
                else
                {
                    // The point before the crossing must be heading east; anything else throws
                    // with the default message.
                    throw new ApplicationException();
                }

                // The first point past the crossing lies east of the line, so it gets +360; -170,
                // for example, becomes 190.
                casepoint = list[idxshift[0]];
                plistOut.Add(new WideGeoPointWithBearing(casepoint.LongitudeAsDegrees + 360, casepoint.LatitudeAsDegrees, casepoint.BearingInDegrees, PointOrigin.FromSource));

                if (casepoint.BearingInDegrees > 180) // it is leaving after just one point at lontitude -180
                {
                    // A westward bearing here means the ring turns back at once. That is accepted
                    // only when the next point has a negative longitude other than -180.
                    casepoint = list[idxshift[1]];
                    if (casepoint.LongitudeAsDegrees == -180 || casepoint.LongitudeAsDegrees > 0)
                    {
                        throw new ApplicationException("not ready for immediate change of direction with crossing or touching the dateline");
                    }
                }
                // The points after the eastward crossing stay shifted until a DetermineShift*
                // method clears shiftNext.
                bool shiftNext = true;
                // The loop stops before the last entry: that point is the crossing start already
                // placed first, and its segment back to idxshift[0] is the crossing handled above.
                // Each step emits only fromP, so every point appears exactly once.
                for (int i = 1; i < idxshift.Count - 1;  i++)
                {
                    GeoPointWithBearing fromP = list[idxshift[i]];
                    GeoPointWithBearing toP = list[idxshift[i + 1]];
                    // shift is captured before the segment is classified, because fromP lies
                    // before any crossing on that segment; the classification only affects later
                    // points.
                    bool shift = shiftNext;

                    // A segment along a meridian cannot reach the line from one side to the other,
                    // so it leaves the state as it is.
                    if (fromP.LongitudeAsDegrees != toP.LongitudeAsDegrees)
                    {
                        if ((fromP.BearingInDegrees > 0) && (fromP.BearingInDegrees < 180))
                        {
                            if (fromP.LongitudeAsDegrees > toP.LongitudeAsDegrees)
                            {
                                if (toP.LongitudeAsDegrees == -180)
                                {
                                    // arriving eastward on line - potential crossing
                                    DetermineShiftArrivingFromEastward(ref lastCrossing, ref shiftNext);
                                }
                                else if (fromP.LongitudeAsDegrees == 180)
                                {
                                    // departing eastward from line - potential crossing
                                    DetermineShiftDepartingEastward(ref lastCrossing, ref eastwardCrossings, westwardCrossings, ref shiftNext);
                                }
                                else
                                {
                                    // crossing
                                    DetermineShiftEastwardCrossing(ref lastCrossing, ref eastwardCrossings, westwardCrossings, ref shiftNext);
                                }
                            }
                            else if (fromP.LongitudeAsDegrees == -180)
                            {
                                // departing eastward from line - potential crossing
                                DetermineShiftDepartingEastward(ref lastCrossing, ref eastwardCrossings, westwardCrossings, ref shiftNext);
                            }
                            else if (toP.LongitudeAsDegrees == 180)
                            {
                                // arriving eastward on line - potential crossing
                                DetermineShiftArrivingFromEastward(ref lastCrossing, ref shiftNext);
                            }
                        }
                        else if (fromP.BearingInDegrees > 180)
                        {
                            if (toP.LongitudeAsDegrees > fromP.LongitudeAsDegrees)
                            {
                                if (toP.LongitudeAsDegrees == 180)
                                {
                                    // arriving westward on line - potential crossing
                                    DetermineShiftArrivingFromWestward(ref lastCrossing, ref shiftNext);
                                }
                                else if (fromP.LongitudeAsDegrees == -180)
                                {
                                    // departing westward from line  - potential crossing
                                    DetermineShiftDepartingWestward(ref lastCrossing, eastwardCrossings, ref westwardCrossings, ref shiftNext);
                                }
                                else
                                {
                                    // crossing
                                    DetermineShiftWestwardCrossing(ref lastCrossing, eastwardCrossings, ref westwardCrossings, ref shiftNext);
                                }
                            }
                            else if (fromP.LongitudeAsDegrees == 180)
                            {
                                // departing westward from line  - potential crossing
                                DetermineShiftDepartingWestward(ref lastCrossing, eastwardCrossings, ref westwardCrossings, ref shiftNext);
                            }
                            else if (toP.LongitudeAsDegrees == -180)
                            {
                                // arriving westward on line - potential crossing
                                DetermineShiftArrivingFromWestward(ref lastCrossing, ref shiftNext);
                            }
                        }
                    }

                    // A vertex on the line lies at 180 in the wide frame, whichever side the ring
                    // comes from: +180 never gets +360 and -180 always does, as for the first point
                    // above, e.g. 170 -> 180 -> -170 becomes 170, 180, 190.
                    if ((shift && fromP.LongitudeAsDegrees != 180) || fromP.LongitudeAsDegrees == -180)
                    {
                        plistOut.Add(new WideGeoPointWithBearing(fromP.LongitudeAsDegrees + 360, fromP.LatitudeAsDegrees, fromP.BearingInDegrees, PointOrigin.FromSource));
                    }
                    else
                    {
                        plistOut.Add(new WideGeoPointWithBearing(fromP.LongitudeAsDegrees, fromP.LatitudeAsDegrees, fromP.BearingInDegrees, PointOrigin.FromSource));
                    }
                }
            }
            else
            {
                // No crossing: the ring is copied with its longitudes unchanged.
                foreach (GeoPointWithBearing p in list)
                {
                    plistOut.Add(new WideGeoPointWithBearing(p.LongitudeAsDegrees, p.LatitudeAsDegrees, p.BearingInDegrees, PointOrigin.FromSource));
                }
            }
            return hasCrossing;
        }

        /// <summary>
        /// First-pass step for a segment leaving the line eastward. After an eastward arrival it
        /// completes an eastward crossing through a vertex on the line and records this segment as
        /// the crossing if none was recorded yet. It fails when the previous full crossing was also
        /// eastward. With no state yet, or after a westward arrival, it only notes the departure.
        /// After a crossing or another departure it throws.
        /// </summary>
        private static void HandleDepartingEastward(ref DateLineCrossingType lastCrossing, ref DateLineFullCrossingType lastFullCrossing, ref int idxOfOneEastwardCrossingSegment, ref bool hasCrossing, int i)
        {
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    lastCrossing = DateLineCrossingType.DepartingEastward;
                    break;
                case DateLineCrossingType.ArrivingFromEastward:
                    lastCrossing = DateLineCrossingType.EastwardCrossing;
                    hasCrossing = true;
                    if (idxOfOneEastwardCrossingSegment < 0)
                    {
                        idxOfOneEastwardCrossingSegment = i;
                    }
                    if (lastFullCrossing == DateLineFullCrossingType.EastwardCrossing)
                    {
                        throw new ApplicationException("cannot shift - spans more than 360");
                    }
                    else
                    {
                        lastFullCrossing = DateLineFullCrossingType.EastwardCrossing;
                    }
                    break;
                case DateLineCrossingType.ArrivingFromWestward:
                    lastCrossing = DateLineCrossingType.DepartingEastward;
                    break;
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingEastward:
                    throw new ApplicationException("cannot shift - spans more than 360");
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("cannot shift - spans 360");
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Pass-2 counterpart of HandleDepartingEastward. Completing an eastward crossing via a
        /// vertex on the line keeps shifting for the following points.
        /// </summary>
        private static void DetermineShiftDepartingEastward(ref DateLineCrossingType lastCrossing, ref int eastwardCrossings, int westwardCrossings, ref bool shiftNext)
        {
            // A westward arrival followed by an eastward departure is a touch: the state changes
            // but shiftNext does not. Having no state throws, because the second pass always
            // begins after a crossing.
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    throw new ApplicationException("must have crossing");
                case DateLineCrossingType.ArrivingFromEastward:
                    lastCrossing = DateLineCrossingType.EastwardCrossing;
                    eastwardCrossings++;
                    CheckCrossingsDiff(eastwardCrossings, westwardCrossings);
                    shiftNext = true;

                    break;
                case DateLineCrossingType.ArrivingFromWestward:
                    lastCrossing = DateLineCrossingType.DepartingEastward;
                    break;
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingEastward:
                    throw new ApplicationException("impossible");
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("cannot shift - spans 360");
                default:
                    throw new NotImplementedException();
            }
        }


        /// <summary>
        /// Mirror of HandleDepartingEastward for westward movement. A completed westward crossing
        /// sets hasCrossing but records no index, since the second pass starts only at eastward
        /// crossings.
        /// </summary>
        private static void HandleDepartingWestward(ref DateLineCrossingType lastCrossing, ref DateLineFullCrossingType lastFullCrossing, ref bool hasCrossing)
        {
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    lastCrossing = DateLineCrossingType.DepartingWestward;
                    break;
                case DateLineCrossingType.ArrivingFromWestward:
                    lastCrossing = DateLineCrossingType.WestwardCrossing;
                    hasCrossing = true;
                    if (lastFullCrossing == DateLineFullCrossingType.WestwardCrossing)
                    {
                        throw new ApplicationException("cannot shift - spans more than 360");
                    }
                    else
                    {
                        lastFullCrossing = DateLineFullCrossingType.WestwardCrossing;
                    }
                    break;
                case DateLineCrossingType.ArrivingFromEastward:
                    lastCrossing = DateLineCrossingType.DepartingWestward;
                    break;
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("cannot shift - spans more than 360");
                case DateLineCrossingType.DepartingEastward:
                    throw new ApplicationException("cannot shift - spans 360");
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Second-pass step for a westward departure from the line. After a westward arrival it
        /// counts a westward crossing and clears shiftNext, so later points keep their longitude.
        /// After an eastward arrival it is a touch, and shiftNext is unchanged.
        /// </summary>
        private static void DetermineShiftDepartingWestward(ref DateLineCrossingType lastCrossing, int eastwardCrossings, ref int westwardCrossings, ref bool shiftNext)
        {
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    throw new ApplicationException("must have crossing");
                case DateLineCrossingType.ArrivingFromWestward:
                    lastCrossing = DateLineCrossingType.WestwardCrossing;
                    westwardCrossings++;
                    CheckCrossingsDiff(eastwardCrossings, westwardCrossings);
                    shiftNext = false;
                    break;
                case DateLineCrossingType.ArrivingFromEastward:
                    lastCrossing = DateLineCrossingType.DepartingWestward;
                    break;
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("impossible");
                case DateLineCrossingType.DepartingEastward:
                    throw new ApplicationException("cannot shift - spans 360");
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// First-pass step for a segment passing over the line eastward. Two full crossings in the
        /// same direction with none the other way between them would span more than 360 degrees, so
        /// a repeated eastward crossing throws. With no state yet, or after westward movement, it
        /// records the crossing and, if it is the first, its segment index i.
        /// </summary>
        private static void HandleEastwardCrossing(ref DateLineCrossingType lastCrossing, ref DateLineFullCrossingType lastFullCrossing, ref int idxOfOneEastwardCrossingSegment, ref bool hasCrossing, int i)
        {
            if (lastFullCrossing == DateLineFullCrossingType.EastwardCrossing)
            {
                throw new ApplicationException("cannot shift - spans more than 360");
            }
            else
            {
                lastFullCrossing = DateLineFullCrossingType.EastwardCrossing;
            }

            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    lastCrossing = DateLineCrossingType.EastwardCrossing;
                    hasCrossing = true;
                    if (idxOfOneEastwardCrossingSegment < 0)
                    {
                        idxOfOneEastwardCrossingSegment = i;
                    }
                    break;
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.ArrivingFromEastward:
                case DateLineCrossingType.ArrivingFromWestward:
                case DateLineCrossingType.DepartingEastward:
                    throw new ApplicationException("cannot shift - spans more than 360");
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingWestward:
                    lastCrossing = DateLineCrossingType.EastwardCrossing;
                    hasCrossing = true;
                    if (idxOfOneEastwardCrossingSegment < 0)
                    {
                        idxOfOneEastwardCrossingSegment = i;
                    }
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Second-pass step for a full eastward crossing. It counts the crossing, checks the
        /// east/west balance and sets shiftNext, so the points after the line get +360.
        /// </summary>
        private static void DetermineShiftEastwardCrossing(ref DateLineCrossingType lastCrossing, ref int eastwardCrossings, int westwardCrossings, ref bool shiftNext)
        {
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    throw new ApplicationException("must have crossing");
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.ArrivingFromEastward:
                case DateLineCrossingType.ArrivingFromWestward:
                case DateLineCrossingType.DepartingEastward:
                    throw new ApplicationException("cannot shift - spans more than 360");
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingWestward:
                    lastCrossing = DateLineCrossingType.EastwardCrossing;
                    eastwardCrossings++;
                    CheckCrossingsDiff(eastwardCrossings, westwardCrossings);
                    shiftNext = true;
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Westward counterpart of HandleEastwardCrossing. It records no segment index.
        /// </summary>
        private static void HandleWestwardCrossing(ref DateLineCrossingType lastCrossing, ref DateLineFullCrossingType lastFullCrossing, ref bool hasCrossing)
        {
            if (lastFullCrossing == DateLineFullCrossingType.WestwardCrossing)
            {
                throw new ApplicationException("cannot shift - spans more than 360");
            }
            else
            {
                lastFullCrossing = DateLineFullCrossingType.WestwardCrossing;
            }
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    lastCrossing = DateLineCrossingType.WestwardCrossing;
                    hasCrossing = true;
                    break;
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.ArrivingFromEastward:
                case DateLineCrossingType.ArrivingFromWestward:
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("cannot shift - spans more than 360");
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.DepartingEastward:
                    lastCrossing = DateLineCrossingType.WestwardCrossing;
                    hasCrossing = true;
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Second-pass step for a full westward crossing. The points after it go back to unshifted
        /// longitudes.
        /// </summary>
        private static void DetermineShiftWestwardCrossing(ref DateLineCrossingType lastCrossing, int eastwardCrossings, ref int westwardCrossings, ref bool shiftNext)
        {
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    throw new ApplicationException("must have crossing");
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.ArrivingFromEastward:
                case DateLineCrossingType.ArrivingFromWestward:
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("impossible");
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.DepartingEastward:
                    lastCrossing = DateLineCrossingType.WestwardCrossing;
                    shiftNext = false;
                    westwardCrossings++;
                    CheckCrossingsDiff(eastwardCrossings, westwardCrossings);
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// First-pass step for an eastward segment ending on the line. After an earlier eastward
        /// departure the ring has gone all the way round, which only isATA accepts. After westward
        /// movement the arrival is noted, and whether there is a crossing is decided by the next
        /// departure.
        /// </summary>
        private static void HandleArrivingFromEastward(ref DateLineCrossingType lastCrossing, ref DateLineFullCrossingType lastFullCrossing, bool isATA)
        {
            if (lastFullCrossing == DateLineFullCrossingType.EastwardCrossing)
            {
                throw new ApplicationException("cannot shift - spans more than 360");
            }
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    lastCrossing = DateLineCrossingType.ArrivingFromEastward;
                    break;
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.ArrivingFromEastward:
                    throw new ApplicationException("cannot shift - spans more than 360");
                case DateLineCrossingType.DepartingEastward:
                    if (isATA)
                    {
                        lastCrossing = DateLineCrossingType.ArrivingFromEastward;
                    }
                    else
                    {
                        throw new ApplicationException("cannot shift - spans 360");
                    }
                    break;
                case DateLineCrossingType.ArrivingFromWestward:
                    throw new ApplicationException("cannot shift - spans 360");
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingWestward:
                    lastCrossing = DateLineCrossingType.ArrivingFromEastward;
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Second-pass step for an eastward arrival on the line after westward movement. shiftNext
        /// becomes true, so the points from the next segment on are shifted.
        /// </summary>
        private static void DetermineShiftArrivingFromEastward(ref DateLineCrossingType lastCrossing, ref bool shiftNext)
        {
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    throw new ApplicationException("must have crossing");
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.ArrivingFromEastward:
                    throw new ApplicationException("impossible");
                case DateLineCrossingType.ArrivingFromWestward:
                case DateLineCrossingType.DepartingEastward:
                    throw new ApplicationException("cannot shift - spans 360");
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.DepartingWestward:
                    lastCrossing = DateLineCrossingType.ArrivingFromEastward;
                    shiftNext = true;
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Westward counterpart of HandleArrivingFromEastward, with no isATA allowance.
        /// </summary>
        private static void HandleArrivingFromWestward(ref DateLineCrossingType lastCrossing, ref DateLineFullCrossingType lastFullCrossing)
        {
            if (lastFullCrossing == DateLineFullCrossingType.WestwardCrossing)
            {
                throw new ApplicationException("cannot shift - spans more than 360");
            }
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    lastCrossing = DateLineCrossingType.ArrivingFromWestward;
                    break;
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.ArrivingFromWestward:
                    throw new ApplicationException("cannot shift - spans more than 360");
                case DateLineCrossingType.ArrivingFromEastward:
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("cannot shift - spans 360");
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.DepartingEastward:
                    lastCrossing = DateLineCrossingType.ArrivingFromWestward;
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Second-pass step for a westward arrival after eastward movement. shiftNext becomes false
        /// for the points that follow.
        /// </summary>
        private static void DetermineShiftArrivingFromWestward(ref DateLineCrossingType lastCrossing, ref bool shiftNext)
        {
            switch (lastCrossing)
            {
                case DateLineCrossingType.None:
                    throw new ApplicationException("must have crossing");
                case DateLineCrossingType.WestwardCrossing:
                case DateLineCrossingType.ArrivingFromWestward:
                    throw new ApplicationException("impossible");
                case DateLineCrossingType.ArrivingFromEastward:
                case DateLineCrossingType.DepartingWestward:
                    throw new ApplicationException("cannot shift - spans 360");
                case DateLineCrossingType.EastwardCrossing:
                case DateLineCrossingType.DepartingEastward:
                    lastCrossing = DateLineCrossingType.ArrivingFromWestward;
                    shiftNext = false;
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Keeps the eastward and westward crossings seen in the second pass balanced: the counts
        /// may differ by at most one, so 2 eastward against 0 westward throws.
        /// </summary>
        private static void CheckCrossingsDiff(int eastwardCrossings, int westwardCrossings)
        {
            if (Math.Abs(eastwardCrossings - westwardCrossings) > 1)
            {
                throw new ApplicationException("cannot handle two or more unmatched eastward or westward crossings");
            }
        }

        /// <summary>
        /// Clips every part of a wide contour to the longitude range of e and drops the bearings. A
        /// part may split into several pieces. Pieces that are null, have fewer than three points
        /// or have zero signed area are left out, so the result can have more or fewer parts than
        /// the input.
        /// </summary>
        public static WideGeoContourSansBearing TruncateByLongitude(WideGeoContourWithBearing c, WideGeoExtent e)
        {
            WideGeoContourSansBearing pc = new WideGeoContourSansBearing();
            pc.Parts = new List<WideGeoContourPartSansBearing>(c.Parts.Count);
            foreach (WideGeoContourPartWithBearing wp in c.Parts)
            {
                foreach (List<WideGeoPointSansBearing> preslist in TruncateByLongitude(wp.Points, e))
                {
                    if (preslist != null && preslist.Count > 2)
                    {
                        if (GetAreaSigned(preslist) != 0)
                        {
                            WideGeoContourPartSansBearing cp = new WideGeoContourPartSansBearing();
                            cp.Points = preslist;
                            pc.Parts.Add(cp);
                        }
                    }
                }
            }
            return pc;
        }

        /// <summary>
        /// Clips one ring to e.xMin..e.xMax and returns its pieces. A ring with no point outside
        /// the range is returned whole as one piece, with every point tagged FromSource. Otherwise
        /// the ring is restarted at an inward crossing of the west edge and handed to the
        /// west-entry clipper. If only east-edge entries exist, it is first turned 180 degrees
        /// about (box centre, 0), so that an east entry becomes a west one, then clipped and turned
        /// back.
        /// </summary>
        internal static List<List<WideGeoPointSansBearing>> TruncateByLongitude(IReadOnlyList<WideGeoPointWithBearing> _list, WideGeoExtent e)
        {
            bool rotate = false;
            for (int k = 0; k < _list.Count; k++)
            {
                if (_list[k].X < e.xMin || _list[k].X > e.xMax)
                {
                    rotate = true;
                    break;
                }
            }
            if (!rotate)
            {
                List<WideGeoPointSansBearing> list = new List<WideGeoPointSansBearing>(_list.Count);
                for (int k = 0; k < _list.Count; k++)
                {
                    list.Add(new WideGeoPointSansBearing(_list[k].X, _list[k].Y, PointOrigin.FromSource));
                }
                return new List<List<WideGeoPointSansBearing>>(new List<WideGeoPointSansBearing>[] { list });
            }

            bool wasRotated = false;
            List<WideGeoPointWithBearing> newlist = null;
            double max = double.MinValue;
            int maxidx = -1;
            // Picks the inward crossing of xMin, a point at or west of it followed by one east of
            // it, whose start point is highest. On ties the first one found is kept.
            for (int k = 0; k < _list.Count; k++)
            {
                WideGeoPointWithBearing curp = _list[k];
                WideGeoPointWithBearing nextp = (k == _list.Count - 1) ? _list[0] : _list[k + 1];
                if ((curp.X <= e.xMin && nextp.X > e.xMin) && (curp.Y > max))
                {
                    max = curp.Y;
                    maxidx = k;
                }
            }

            // No west entry: look for the inward crossing of xMax with the lowest start. After the
            // 180-degree turn it becomes the highest west entry.
            if (maxidx == -1)
            {

                // start the test from the bottom

                double min = double.MaxValue;
                int minidx = -1;
                for (int k = 0; k < _list.Count; k++)
                {
                    WideGeoPointWithBearing curp = _list[k];
                    WideGeoPointWithBearing nextp = (k == _list.Count - 1) ? _list[0] : _list[k + 1];
                    if ((curp.X >= e.xMax && nextp.X < e.xMax) && (curp.Y < min))
                    {
                        min = curp.Y;
                        minidx = k;
                    }
                }
                if (minidx > -1)
                {
                    newlist = new List<WideGeoPointWithBearing>(_list.Count);
                    for (int k = minidx; k < _list.Count; k++)
                    {
                        newlist.Add(_list[k]);
                    }
                    for (int k = 0; k < minidx; k++)
                    {
                        newlist.Add(_list[k]);
                    }
                    wasRotated = true;
                    // The turn maps x to 2·centre − x and y to −y, which swaps xMin and xMax but
                    // keeps the same box. Example: with a box of 10..30, the point 28, 5 becomes
                    // 12, -5.
                    newlist = RotateContourAroundCenterOfLongitudeBox(newlist, e);
                }
                else
                {
                    // In this branch no segment crosses either edge inward. The tests below check
                    // for every point at or east of xMax, then for every point at or west of xMin.
                    // Either way nothing lies inside.
                    bool entirelyToTheEast = true;
                    for (int k = 0; k < _list.Count; k++)
                    {
                        if (_list[k].X < e.xMax)
                        {
                            entirelyToTheEast = false;
                            break;
                        }
                    }
                    if (!entirelyToTheEast)
                    {
                        bool entirelyToTheWest = true;
                        for (int k = 0; k < _list.Count; k++)
                        {
                            if (_list[k].X > e.xMin)
                            {
                                entirelyToTheWest = false;
                                break;
                            }
                        }
                        if (entirelyToTheWest)
                        {
                            // A single null piece stands for nothing inside; the contour-level
                            // caller skips null pieces.
                            return new List<List<WideGeoPointSansBearing>>(new List<WideGeoPointSansBearing>[1]);
                        }
                        else
                        {
                            throw new NotImplementedException("imposs.");
                        }
                    }
                    else
                    {
                        return new List<List<WideGeoPointSansBearing>>(new List<WideGeoPointSansBearing>[1]);
                    }
                }
            }
            else
            {
                // start the test from the top
                newlist = new List<WideGeoPointWithBearing>(_list.Count);
                // The new start changes only where the ring begins, not its cyclic order, so the
                // first segment is the chosen entry.
                for (int k = maxidx; k < _list.Count; k++)
                {
                    newlist.Add(_list[k]);
                }
                for (int k = 0; k < maxidx; k++)
                {
                    newlist.Add(_list[k]);
                }
            }
            // When wasRotated is set, the pieces come back in the turned frame and are turned back
            // about the same centre.
            List<List<WideGeoPointSansBearing>> prelist = TruncateByLongitudeWhereExistsEntryPointFromWest(e, newlist);
            if (wasRotated)
            {
                return RotateContoursAroundCenterOfLongitudeBox(prelist, e.xMin, e.xMax);
            }
            else
            {
                return prelist;
            }
        }

        /// <summary>
        /// Walks the ring from its west entry and cuts it into runs inside the box. Each run is
        /// closed when the ring reaches an edge, and HandleLongitudeTerminatePointList files it:
        /// runs joining both edges are straddles keyed by their start latitude, and runs leaving
        /// and returning on one edge are that side's contours or cutouts. lastCrossing holds the
        /// type and latitude of the last edge event recorded. StitchTogetherPieces then joins the
        /// runs into closed pieces.
        /// </summary>
        private static List<List<WideGeoPointSansBearing>> TruncateByLongitudeWhereExistsEntryPointFromWest(WideGeoExtent e, List<WideGeoPointWithBearing> list)
        {
            LongitudeCrossing lastCrossing = null;
            SortedList<double, List<WideGeoPointSansBearing>> eastwardStraddles = new SortedList<double, List<WideGeoPointSansBearing>>(new ReverseDoubleComparer());
            SortedList<double, List<WideGeoPointSansBearing>> westwardStraddles = new SortedList<double, List<WideGeoPointSansBearing>>(new ReverseDoubleComparer());
            List<WideGeoPointSansBearing> plist = new List<WideGeoPointSansBearing>();
            List<List<WideGeoPointSansBearing>> contoursAtEast = new List<List<WideGeoPointSansBearing>>();
            List<List<WideGeoPointSansBearing>> contoursAtWest = new List<List<WideGeoPointSansBearing>>();
            List<List<WideGeoPointSansBearing>> cutoutsAtEast = new List<List<WideGeoPointSansBearing>>();
            List<List<WideGeoPointSansBearing>> cutoutsAtWest = new List<List<WideGeoPointSansBearing>>();

            for (int i = 0; i < list.Count; i++)
            {
                WideGeoPointWithBearing p1 = list[i];
                WideGeoPointWithBearing p2 = (i == list.Count - 1) ? list[0] : list[i + 1];

                double bearing = p1.BearingInDegrees;
                // On a pole both ends have latitude ±90, so the stored bearing is replaced by 90
                // or 270 worked out from the longitudes.
                if ((p1.Y == 90 && p2.Y == 90) || (p1.Y == -90 && p2.Y == -90))
                {
                    bearing = GetEquivBearingInDegreesAtPoles(p1, p2);
                }
                if (bearing < 0)
                {
                    throw new ApplicationException("negative bearings not supported");
                }
                else if (bearing >= 360)
                {
                    throw new ApplicationException("bearings >= 360 not supported");
                }


                // p1 strictly inside extends the current run; a repeat of the point just added is
                // skipped silently.
                if (p1.X > e.xMin && p1.X < e.xMax)
                {
                    AddNoDuplicates(plist, p1, true);
                    
                    if (p2.X > e.xMin && p2.X < e.xMax)
                    {
                        // do nothing
                    }
                    else if (p2.X == e.xMin || p2.X == e.xMax)
                    {
                        // p2 on an edge: the run ends at that vertex and is filed, and the touch
                        // is remembered for the next run.
                        AddNoDuplicates(plist, p2);
                        HandleLongitudeTerminatePointList(plist, eastwardStraddles, westwardStraddles, contoursAtEast, contoursAtWest, cutoutsAtEast, cutoutsAtWest, lastCrossing, e);
                        lastCrossing = new LongitudeCrossing(p2.X == e.xMin ? LongitudeCrossingType.WestTouch : LongitudeCrossingType.EastTouch, p2.Y);
                    }
                    else
                    {
                        if (bearing == 0 || bearing == 180)
                        {
                            throw new ApplicationException("imposs. because it would have been handled in the if (p2.X > e.xMin && p2.X < e.xMax) case");
                        }
                        else
                        {
                            // Leaving through an edge: the bearing picks the edge, xMax when
                            // heading east and xMin when heading west, and the crossing point ends
                            // the run.
                            WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLongitude(p1, p2, bearing < 180 ? e.xMax : e.xMin);
                            if (pn == null)
                            {
                                throw new ApplicationException("expecting an intersection");
                            }
                            AddNoDuplicates(plist, pn);
                            HandleLongitudeTerminatePointList(plist, eastwardStraddles, westwardStraddles, contoursAtEast, contoursAtWest, cutoutsAtEast, cutoutsAtWest, lastCrossing, e);
                            lastCrossing = new LongitudeCrossing(bearing < 180 ? LongitudeCrossingType.EastwardCrossingIn : LongitudeCrossingType.WestwardCrossingIn, pn.Y);
                        }
                    }
                }
                else
                {
                    // p1 on an edge with p2 moving inward: a new run must start here, so a run
                    // still open is a logic error.
                    if (p1.X == e.xMin && p2.X > e.xMin || p1.X == e.xMax && p2.X < e.xMax)
                    {
                        if (plist.Count > 0)
                        {
                            throw new ApplicationException("logic error");
                        }
                        else
                        {
                            AddNoDuplicates(plist, p1);
                            // p2 strictly inside: the run opens with both points, and the touch at
                            // p1 is remembered.
                            if ((p1.X == e.xMin && p2.X < e.xMax) || (p1.X == e.xMax && p2.X > e.xMin))
                            {
                                AddNoDuplicates(plist, p2);
                                lastCrossing = new LongitudeCrossing(p1.X == e.xMin ? LongitudeCrossingType.WestTouch : LongitudeCrossingType.EastTouch, p1.Y);
                            }
                            else if ((p1.X == e.xMin && p2.X == e.xMax) || (p1.X == e.xMax && p2.X == e.xMin))
                            {
                                // p2 on the opposite edge: a two-point run spanning the box is
                                // filed at once.
                                AddNoDuplicates(plist, p2);
                                HandleLongitudeTerminatePointList(plist, eastwardStraddles, westwardStraddles, contoursAtEast, contoursAtWest, cutoutsAtEast, cutoutsAtWest, new LongitudeCrossing(p1.X == e.xMin ? LongitudeCrossingType.WestTouch : LongitudeCrossingType.EastTouch, p1.Y), e);
                                lastCrossing = new LongitudeCrossing(p1.X == e.xMin ? LongitudeCrossingType.EastTouch : LongitudeCrossingType.WestTouch, p2.Y);
                            }
                            else if ((p1.X == e.xMin && p2.X > e.xMax) || (p1.X == e.xMax && p2.X < e.xMin))
                            {
                                // p2 beyond the opposite edge: the run is p1 plus the crossing of
                                // that edge, filed at once.
                                WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLongitude(p1, p2, p1.X == e.xMin ? e.xMax : e.xMin);
                                if (pn == null)
                                {
                                    throw new ApplicationException("expecting an intersection");
                                }
                                AddNoDuplicates(plist, pn);
                                HandleLongitudeTerminatePointList(plist, eastwardStraddles, westwardStraddles, contoursAtEast, contoursAtWest, cutoutsAtEast, cutoutsAtWest, new LongitudeCrossing(p1.X == e.xMin ? LongitudeCrossingType.WestTouch : LongitudeCrossingType.EastTouch, p1.Y), e);
                                lastCrossing = new LongitudeCrossing(p1.X == e.xMin ? LongitudeCrossingType.EastwardCrossingIn : LongitudeCrossingType.WestwardCrossingIn, pn.Y);
                            }
                            else
                            {
                                throw new ApplicationException("logic error");
                            }
                        }
                    }
                    else
                    {
                        // p1 is outside, or on an edge moving outward. A segment that stays
                        // outside adds nothing.
                        if ((p2.X > e.xMin && p2.X < e.xMax))
                        {
                            if (bearing == 0 || bearing == 180)
                            {
                                throw new ApplicationException("imposs.");
                            }
                            else
                            {
                                // Entering across one edge opens a run at the crossing: xMin for
                                // eastward segments and xMax for westward ones.
                                WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLongitude(p1, p2, bearing < 180 ? e.xMin : e.xMax);
                                if (pn == null)
                                {
                                    throw new ApplicationException("expecting an intersection");
                                }
                                if (plist.Count > 0)
                                {
                                    throw new ApplicationException("logic error");
                                }
                                AddNoDuplicates(plist, pn);
                                lastCrossing = new LongitudeCrossing(bearing < 180 ? LongitudeCrossingType.EastwardCrossingOut : LongitudeCrossingType.WestwardCrossingOut, pn.Y);
                            }
                        }
                        else if ((p2.X == e.xMax && p1.X < e.xMin) || (p2.X == e.xMin && p1.X > e.xMax))
                        {
                            // Entering from beyond one edge straight onto the other edge: the run
                            // is the crossing plus p2, filed at once.
                            WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLongitude(p1, p2, p2.X == e.xMax ? e.xMin : e.xMax);
                            if (pn == null)
                            {
                                throw new ApplicationException("expecting an intersection");
                            }
                            AddNoDuplicates(plist, pn);
                            AddNoDuplicates(plist, p2);
                            HandleLongitudeTerminatePointList(plist, eastwardStraddles, westwardStraddles, contoursAtEast, contoursAtWest, cutoutsAtEast, cutoutsAtWest, new LongitudeCrossing(p2.X == e.xMax ? LongitudeCrossingType.EastwardCrossingOut : LongitudeCrossingType.WestwardCrossingOut, pn.Y), e);
                            lastCrossing = new LongitudeCrossing(p2.X == e.xMax ? LongitudeCrossingType.EastTouch : LongitudeCrossingType.WestTouch, p2.Y);
                        }
                        else if ((p1.X < e.xMin && p2.X > e.xMax) || (p1.X > e.xMax && p2.X < e.xMin))
                        {
                            if (bearing == 0 || bearing == 180)
                            {
                                throw new ApplicationException("imposs.");
                            }
                            else
                            {
                                // A segment passing over the whole box gives two crossings, the
                                // near edge first, filed together as one two-point run.
                                WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLongitude(p1, p2, bearing < 180 ? e.xMin : e.xMax);
                                if (pn == null)
                                {
                                    throw new ApplicationException("expecting an intersection");
                                }
                                if (plist.Count > 0)
                                {
                                    throw new ApplicationException("logic error");
                                }
                                AddNoDuplicates(plist, pn);
                                lastCrossing = new LongitudeCrossing(bearing < 180 ? LongitudeCrossingType.EastwardCrossingOut : LongitudeCrossingType.WestwardCrossingOut, pn.Y);
                                pn = GetIntersectionBetweenSegmentAndLongitude(p1, p2, bearing < 180 ? e.xMax : e.xMin);
                                if (pn == null)
                                {
                                    throw new ApplicationException("expecting an intersection");
                                }
                                AddNoDuplicates(plist, pn);
                                HandleLongitudeTerminatePointList(plist, eastwardStraddles, westwardStraddles, contoursAtEast, contoursAtWest, cutoutsAtEast, cutoutsAtWest, lastCrossing, e);
                                lastCrossing = new LongitudeCrossing(bearing < 180 ? LongitudeCrossingType.EastwardCrossingIn : LongitudeCrossingType.WestwardCrossingIn, pn.Y);
                            }
                        }
                    }
                }
            }

            // Because the ring starts at an entry, every run must have been closed by the time the
            // walk comes back round to it.
            if (plist.Count > 0)
            {
                throw new ApplicationException("logic error: expecting the list to have been classified");
            }

            return StitchTogetherPieces(eastwardStraddles, westwardStraddles, contoursAtEast, contoursAtWest, cutoutsAtEast, cutoutsAtWest, e, true);
        }

        /// <summary>
        /// Latitude version of the west-entry clipper. The ring starts at an inward crossing of
        /// yMax, and direction comes from the change in Y rather than from a bearing. Runs are
        /// filed by HandleLatitudeTerminatePointList as straddles, north or south contours and
        /// cutouts, keyed by longitude.
        /// </summary>
        private static List<List<WideGeoPointSansBearing>> TruncateByLatitudeWhereExistsEntryPointFromNorth(WideGeoExtent e, List<WideGeoPointSansBearing> list)
        {
            LatitudeCrossing lastCrossing = null;
            SortedList<double, List<WideGeoPointSansBearing>> southwardStraddles = new SortedList<double, List<WideGeoPointSansBearing>>(new ReverseDoubleComparer());
            SortedList<double, List<WideGeoPointSansBearing>> northwardStraddles = new SortedList<double, List<WideGeoPointSansBearing>>(new ReverseDoubleComparer());
            List<WideGeoPointSansBearing> plist = new List<WideGeoPointSansBearing>();
            List<List<WideGeoPointSansBearing>> contoursAtSouth = new List<List<WideGeoPointSansBearing>>();
            List<List<WideGeoPointSansBearing>> contoursAtNorth = new List<List<WideGeoPointSansBearing>>();
            List<List<WideGeoPointSansBearing>> cutoutsAtSouth = new List<List<WideGeoPointSansBearing>>();
            List<List<WideGeoPointSansBearing>> cutoutsAtNorth = new List<List<WideGeoPointSansBearing>>();

            for (int i = 0; i < list.Count; i++)
            {
                WideGeoPointSansBearing p1 = list[i];
                WideGeoPointSansBearing p2 = (i == list.Count - 1) ? list[0] : list[i + 1];

                if (p1.Y > e.yMin && p1.Y < e.yMax)
                {
                    AddNoDuplicates(plist, p1, true);

                    if (p2.Y > e.yMin && p2.Y < e.yMax)
                    {
                        // do nothing
                    }
                    else if (p2.Y == e.yMin || p2.Y == e.yMax)
                    {
                        AddNoDuplicates(plist, p2);
                        HandleLatitudeTerminatePointList(plist, southwardStraddles, northwardStraddles, contoursAtSouth, contoursAtNorth, cutoutsAtSouth, cutoutsAtNorth, lastCrossing, e);
                        lastCrossing = new LatitudeCrossing(p2.Y == e.yMax ? LatitudeCrossingType.NorthTouch : LatitudeCrossingType.SouthTouch, p2.X);
                    }
                    else
                    {
                        // Leaving from inside: the edge is yMin when Y falls and yMax when it
                        // rises.
                        WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLatitude(p1, p2, p2.Y < p1.Y ? e.yMin : e.yMax);
                        if (pn == null)
                        {
                            throw new ApplicationException("expecting an intersection");
                        }
                        AddNoDuplicates(plist, pn);
                        HandleLatitudeTerminatePointList(plist, southwardStraddles, northwardStraddles, contoursAtSouth, contoursAtNorth, cutoutsAtSouth, cutoutsAtNorth, lastCrossing, e);
                        lastCrossing = new LatitudeCrossing(p2.Y < p1.Y ? LatitudeCrossingType.SouthwardCrossingIn : LatitudeCrossingType.NorthwardCrossingIn, pn.X);
                    }
                }
                else
                {
                    if (p1.Y == e.yMax && p2.Y < e.yMax || p1.Y == e.yMin && p2.Y > e.yMin)
                    {
                        if (plist.Count > 0)
                        {
                            throw new ApplicationException("logic error");
                        }
                        else
                        {
                            AddNoDuplicates(plist, p1);
                            if (p1.Y == e.yMax && p2.Y > e.yMin || p1.Y == e.yMin && p2.Y < e.yMax)
                            {
                                AddNoDuplicates(plist, p2);
                                lastCrossing = new LatitudeCrossing(p1.Y == e.yMax ? LatitudeCrossingType.NorthTouch : LatitudeCrossingType.SouthTouch, p1.X);
                            }
                            else if (p1.Y == e.yMax && p2.Y == e.yMin || p1.Y == e.yMin && p2.Y == e.yMax)
                            {
                                AddNoDuplicates(plist, p2);
                                HandleLatitudeTerminatePointList(plist, southwardStraddles, northwardStraddles, contoursAtSouth, contoursAtNorth, cutoutsAtSouth, cutoutsAtNorth, new LatitudeCrossing(p1.Y == e.yMax ? LatitudeCrossingType.NorthTouch : LatitudeCrossingType.SouthTouch, p1.X), e);
                                lastCrossing = new LatitudeCrossing(p1.Y == e.yMax ? LatitudeCrossingType.SouthTouch : LatitudeCrossingType.NorthTouch, p2.X);
                            }
                            else if ((p1.Y == e.yMax && p2.Y < e.yMin) || (p1.Y == e.yMin && p2.Y > e.yMax))
                            {
                                WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLatitude(p1, p2, p1.Y == e.yMax ? e.yMin : e.yMax);
                                if (pn == null)
                                {
                                    throw new ApplicationException("expecting an intersection");
                                }
                                AddNoDuplicates(plist, pn);
                                HandleLatitudeTerminatePointList(plist, southwardStraddles, northwardStraddles, contoursAtSouth, contoursAtNorth, cutoutsAtSouth, cutoutsAtNorth, new LatitudeCrossing(p1.Y == e.yMax ? LatitudeCrossingType.NorthTouch : LatitudeCrossingType.SouthTouch, p1.X), e);
                                lastCrossing = new LatitudeCrossing(p1.Y == e.yMax ? LatitudeCrossingType.SouthwardCrossingIn : LatitudeCrossingType.NorthwardCrossingIn, pn.X);
                            }
                            else
                            {
                                throw new ApplicationException("logic error");
                            }
                        }
                    }
                    else
                    {
                        if ((p2.Y > e.yMin && p2.Y < e.yMax))
                        {
                            // Entering from outside: the crossed edge is yMax when Y falls and
                            // yMin when it rises.
                            WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLatitude(p1, p2, p1.Y > p2.Y ? e.yMax : e.yMin);
                            if (pn == null)
                            {
                                throw new ApplicationException("expecting an intersection");
                            }
                            if (plist.Count > 0)
                            {
                                throw new ApplicationException("logic error");
                            }
                            AddNoDuplicates(plist, pn);
                            lastCrossing = new LatitudeCrossing(p1.Y > p2.Y ? LatitudeCrossingType.SouthwardCrossingOut : LatitudeCrossingType.NorthwardCrossingOut, pn.X);
                        }
                        else if ((p2.Y == e.yMin && p1.Y > e.yMax) || (p2.Y == e.yMax && p1.Y < e.yMin))
                        {
                            WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLatitude(p1, p2, p2.Y == e.yMin ? e.yMax : e.yMin);
                            if (pn == null)
                            {
                                throw new ApplicationException("expecting an intersection");
                            }
                            AddNoDuplicates(plist, pn);
                            AddNoDuplicates(plist, p2);
                            HandleLatitudeTerminatePointList(plist, southwardStraddles, northwardStraddles, contoursAtSouth, contoursAtNorth, cutoutsAtSouth, cutoutsAtNorth, new LatitudeCrossing(p2.Y == e.yMin ? LatitudeCrossingType.SouthwardCrossingOut : LatitudeCrossingType.NorthwardCrossingOut, pn.X), e);
                            lastCrossing = new LatitudeCrossing(p2.Y == e.yMin ? LatitudeCrossingType.SouthTouch : LatitudeCrossingType.NorthTouch, pn.X);
                        }
                        else if ((p1.Y > e.yMax && p2.Y < e.yMin) || (p1.Y < e.yMin && p2.Y > e.yMax))
                        {
                            WideGeoPointSansBearing pn = GetIntersectionBetweenSegmentAndLatitude(p1, p2, p1.Y > p2.Y ? e.yMax : e.yMin);
                            if (pn == null)
                            {
                                throw new ApplicationException("expecting an intersection");
                            }
                            if (plist.Count > 0)
                            {
                                throw new ApplicationException("logic error");
                            }
                            AddNoDuplicates(plist, pn);
                            lastCrossing = new LatitudeCrossing(p1.Y > p2.Y ? LatitudeCrossingType.SouthwardCrossingOut : LatitudeCrossingType.NorthwardCrossingOut, pn.X);
                            pn = GetIntersectionBetweenSegmentAndLatitude(p1, p2, p1.Y > p2.Y ? e.yMin : e.yMax);
                            if (pn == null)
                            {
                                throw new ApplicationException("expecting an intersection");
                            }
                            AddNoDuplicates(plist, pn);
                            HandleLatitudeTerminatePointList(plist, southwardStraddles, northwardStraddles, contoursAtSouth, contoursAtNorth, cutoutsAtSouth, cutoutsAtNorth, lastCrossing, e);
                            lastCrossing = new LatitudeCrossing(p1.Y > p2.Y ? LatitudeCrossingType.SouthwardCrossingIn : LatitudeCrossingType.NorthwardCrossingIn, pn.X);
                        }
                    }
                }
            }

            if (plist.Count > 0)
            {
                throw new ApplicationException("logic error: expecting the list to have been classified");
            }

            // The south lists go into the eastward slots of StitchTogetherPieces and the north
            // lists into the westward ones. isLongitude false makes it key pieces by X.
            return StitchTogetherPieces(southwardStraddles, northwardStraddles, contoursAtSouth, contoursAtNorth, cutoutsAtSouth, cutoutsAtNorth, e, false);
        }

        /// <summary>
        /// Appends p unless it equals the current last or first point by exact X and Y, in which
        /// case it throws. A point equal to the first point is therefore refused too.
        /// </summary>
        private static void AddNoDuplicates(List<ProjectedPoint> plist, ProjectedPoint p)
        {
            if (plist.Count == 0 ||
                ((plist[plist.Count - 1].X != p.X || plist[plist.Count - 1].Y != p.Y) && (plist[0].X != p.X || plist[0].Y != p.Y)))
            {
                plist.Add(p);
            }
            else
            {
                throw new ApplicationException("duplicate point");
            }
        }

        /// <summary>
        /// Same test, but with dontComplain set a repeat is skipped instead of throwing. This lets
        /// the inside walk re-offer a vertex that was already added as the end of the previous
        /// segment.
        /// </summary>
        private static void AddNoDuplicates(List<WideGeoPointSansBearing> plist, WideGeoPointSansBearing p, bool dontComplain = false)
        {
            if (plist.Count == 0 ||
                ((plist[plist.Count - 1].X != p.X || plist[plist.Count - 1].Y != p.Y) && (plist[0].X != p.X || plist[0].Y != p.Y)))
            {
                plist.Add(p);
            }
            else if (!dontComplain)
            {
                throw new ApplicationException("duplicate point");
            }
        }

        /// <summary>
        /// Geographic variant using IsDistinctGeoPoint; a repeat of the last or first point throws.
        /// </summary>
        private static void AddNoDuplicates(List<GeoPoint> plist, GeoPoint p)
        {
            if (plist.Count == 0 ||
                (IsDistinctGeoPoint(plist[plist.Count - 1], p) && IsDistinctGeoPoint(plist[0], p)))
            {
                plist.Add(p);
            }
            else
            {
                throw new ApplicationException("duplicate point");
            }
        }

        private static void AddNoDuplicates(List<GeoPointWithBearing> plist, GeoPointWithBearing p)
        {
            if (plist.Count == 0 ||
                (IsDistinctGeoPoint(plist[plist.Count - 1], p) && IsDistinctGeoPoint(plist[0], p)))
            {
                plist.Add(p);
            }
            else
            {
                throw new ApplicationException("duplicate point");
            }
        }

        /// <summary>
        /// Two points count as distinct only if latitude differs in both degrees and radians, or
        /// longitude does. A difference visible in just one representation counts as equal.
        /// </summary>
        private static bool IsDistinctGeoPoint(GeoPoint existing, GeoPoint p)
        {
            return (existing.LatitudeAsRadians != p.LatitudeAsRadians && existing.LatitudeAsDegrees != p.LatitudeAsDegrees) ||
                (existing.LongitudeAsRadians != p.LongitudeAsRadians && existing.LongitudeAsDegrees != p.LongitudeAsDegrees);
        }

        /// <summary>
        /// Pairs the eastward and westward straddles by position in their sorted lists, so the k-th
        /// of each becomes one piece keyed by its Top. Then it adds the side contours and places
        /// the cutouts. The straddle counts must match. Cutouts go first to side contours, smallest
        /// span first, then to straddles, and any left over throws. Each entry is closed by
        /// StitchIt and returned in key order.
        /// </summary>
        private static List<List<WideGeoPointSansBearing>> StitchTogetherPieces(SortedList<double, List<WideGeoPointSansBearing>> eastwardStraddles, SortedList<double, List<WideGeoPointSansBearing>> westwardStraddles, List<List<WideGeoPointSansBearing>> contoursAtEast, List<List<WideGeoPointSansBearing>> contoursAtWest, List<List<WideGeoPointSansBearing>> cutoutsAtEast, List<List<WideGeoPointSansBearing>> cutoutsAtWest, WideGeoExtent e, bool isLongitude)
        {
            if (eastwardStraddles.Count != westwardStraddles.Count)
            {
                throw new ApplicationException("expecting same number of straddles");
            }
            // A walk that filed neither straddles nor side contours throws.
            if (eastwardStraddles.Count == 0 && contoursAtEast.Count + contoursAtWest.Count == 0)
            {
                throw new ApplicationException("expecting contours in lieu of straddles");
            }

            SortedList<double, PointsListsForStitching> listsForStitching = new SortedList<double, PointsListsForStitching>(new ReverseDoubleComparer());
            for (int k = 0; k < eastwardStraddles.Count; k++)
            {
                PointsListsForStitchingWithStraddle straddle = new PointsListsForStitchingWithStraddle(eastwardStraddles.Keys[k], eastwardStraddles.Values[k], westwardStraddles.Values[k], isLongitude);
                listsForStitching.Add(straddle.Top, straddle);
            }

            int countBefore = listsForStitching.Count;
            PreparePointsListsForStitching(listsForStitching, contoursAtEast, cutoutsAtEast, e, true, isLongitude);
            // Each side contour must add exactly one entry, keyed by the coordinate of its first
            // point along the edge.
            if (listsForStitching.Count - countBefore != contoursAtEast.Count)
            {
                throw new ApplicationException("logic error");
            }

            countBefore = listsForStitching.Count;
            PreparePointsListsForStitching(listsForStitching, contoursAtWest, cutoutsAtWest, e, false, isLongitude);
            if (listsForStitching.Count - countBefore != contoursAtWest.Count)
            {
                throw new ApplicationException("logic error");
            }

            // Cutouts left after the side contours must be absorbed by straddles. With no straddle
            // they would be orphaned, so the call throws.
            if (cutoutsAtEast.Count + cutoutsAtWest.Count > 0)
            {
                if (eastwardStraddles.Count == 0)
                {
                    throw new ApplicationException("there will be orphaned cutouts");
                }
                if (cutoutsAtEast.Count > 0)
                {
                    RedistributeRemainingCutouts(listsForStitching, cutoutsAtEast, true, e, isLongitude);
                }
                if (cutoutsAtWest.Count > 0)
                {
                    RedistributeRemainingCutouts(listsForStitching, cutoutsAtWest, false, e, isLongitude);
                }
                if (cutoutsAtEast.Count + cutoutsAtWest.Count > 0)
                {
                    throw new ApplicationException("there are orphaned cutouts");
                }
            }

            List<List<WideGeoPointSansBearing>> stitched = new List<List<WideGeoPointSansBearing>>(listsForStitching.Count);
            foreach (PointsListsForStitching pointsLists in listsForStitching.Values)
            {
                stitched.Add(pointsLists.StitchIt());
            }
            return stitched;
        }

        /// <summary>
        /// Offers each remaining cutout to every straddle in key order. Absorbed ones are removed
        /// by their first point's Y, or X for latitude, so any other cutout starting at the same
        /// value is removed with them.
        /// </summary>
        private static void RedistributeRemainingCutouts(SortedList<double, PointsListsForStitching> listsForStitching, List<List<WideGeoPointSansBearing>> cutouts, bool isAtEastOrSouth, WideGeoExtent e, bool isLongitude)
        {
            foreach (PointsListsForStitching pointsLists in listsForStitching.Values)
            {
                PointsListsForStitchingWithStraddle straddle = pointsLists as PointsListsForStitchingWithStraddle;
                if (straddle != null)
                {
                    HashSet<double> cutoutsToRemove = new HashSet<double>();
                    foreach (List<WideGeoPointSansBearing> cutout in cutouts)
                    {
                        if (straddle.AddCutoutIfFits(cutout, isAtEastOrSouth))
                        {
                            cutoutsToRemove.Add(isLongitude ? cutout[0].Y : cutout[0].X);
                        }
                    }
                    if (cutoutsToRemove.Count > 0)
                    {
                        cutouts.RemoveAll(c => cutoutsToRemove.Contains(isLongitude ? c[0].Y : c[0].X));
                    }
                }
            }
        }

        /// <summary>
        /// Checks that every contour and cutout starts and ends on its edge: xMax or xMin for
        /// longitude, yMin or yMax for latitude. It then files contours by their span along the
        /// edge, smallest first, each getting first pick of the cutouts. East and south contours
        /// must run towards larger values along the edge, and west and north ones towards smaller
        /// values, so the span is positive; e.g. an east contour from Y 10 to Y 25 has span 15.
        /// </summary>
        private static void PreparePointsListsForStitching(SortedList<double, PointsListsForStitching> listsForStitching, List<List<WideGeoPointSansBearing>> contours, List<List<WideGeoPointSansBearing>> cutouts, WideGeoExtent e, bool isAtEastOrSouth, bool isLongitude)
        {
            if (isLongitude)
            {
                double edgeX = isAtEastOrSouth ? e.xMax : e.xMin;
                foreach (List<WideGeoPointSansBearing> contour in contours)
                {
                    if (contour[0].X != edgeX || contour[contour.Count - 1].X != edgeX)
                    {
                        throw new ApplicationException("logic error");
                    }
                }
                foreach (List<WideGeoPointSansBearing> cutout in cutouts)
                {
                    if (cutout[0].X != edgeX || cutout[cutout.Count - 1].X != edgeX)
                    {
                        throw new ApplicationException("logic error");
                    }
                }
            }
            else
            {
                double edgeY = isAtEastOrSouth ? e.yMin : e.yMax;
                foreach (List<WideGeoPointSansBearing> contour in contours)
                {
                    if (contour[0].Y != edgeY || contour[contour.Count - 1].Y != edgeY)
                    {
                        throw new ApplicationException("logic error");
                    }
                }
                foreach (List<WideGeoPointSansBearing> cutout in cutouts)
                {
                    if (cutout[0].Y != edgeY || cutout[cutout.Count - 1].Y != edgeY)
                    {
                        throw new ApplicationException("logic error");
                    }
                }
            }

            // smaller contours get the first chance to take the cutouts
            SortedList<double, List<List<WideGeoPointSansBearing>>> contoursBySpan = new SortedList<double, List<List<WideGeoPointSansBearing>>>();
            foreach (List<WideGeoPointSansBearing> contour in contours)
            {
                WideGeoPointSansBearing first = contour[0];
                WideGeoPointSansBearing last = contour[contour.Count - 1];
                double span;
                if (isLongitude)
                {
                    span = isAtEastOrSouth ? last.Y - first.Y : first.Y - last.Y;
                }
                else
                {
                    span = isAtEastOrSouth ? last.X - first.X : first.X - last.X;
                }
                if (span <= 0)
                {
                    throw new ApplicationException("logic error");
                }
                // Contours of equal span share one bucket and keep their filing order.
                List<List<WideGeoPointSansBearing>> sameSpan = null;
                if (!contoursBySpan.TryGetValue(span, out sameSpan))
                {
                    sameSpan = new List<List<WideGeoPointSansBearing>>();
                    contoursBySpan.Add(span, sameSpan);
                }
                sameSpan.Add(contour);
            }

            foreach (List<List<WideGeoPointSansBearing>> sameSpan in contoursBySpan.Values)
            {
                foreach (List<WideGeoPointSansBearing> contour in sameSpan)
                {
                    HashSet<double> cutoutsToRemove = new HashSet<double>();
                    double key = isLongitude ? contour[0].Y : contour[0].X;
                    PointsListsForStitchingAtSide side = new PointsListsForStitchingAtSide(key, contour, isAtEastOrSouth, isLongitude);
                    // The key is the first point's Y, or X for latitude. SortedList.Add throws if
                    // a straddle or another contour already has that key.
                    listsForStitching.Add(key, side);

                    foreach (List<WideGeoPointSansBearing> cutout in cutouts)
                    {
                        if (side.AddCutoutIfFits(cutout, isAtEastOrSouth))
                        {
                            cutoutsToRemove.Add(isLongitude ? cutout[0].Y : cutout[0].X);
                        }
                    }
                    if (cutoutsToRemove.Count > 0)
                    {
                        cutouts.RemoveAll(c => cutoutsToRemove.Contains(isLongitude ? c[0].Y : c[0].X));
                    }
                }
            }
        }

        /// <summary>
        /// Files a finished run by the edge it ends on and the last edge event. Ending on xMin
        /// after EastwardCrossingIn or WestTouch at latitude L, a run that ended lower than L is a
        /// west contour, a higher one is a west cutout, and equal throws. Ending on xMin after
        /// WestwardCrossingIn or EastTouch, it is a westward straddle keyed by its first latitude.
        /// The xMax case mirrors this with the comparison reversed. A copy is stored, and plist is
        /// cleared for the next run.
        /// </summary>
        private static void HandleLongitudeTerminatePointList(List<WideGeoPointSansBearing> plist, SortedList<double, List<WideGeoPointSansBearing>> eastwardStraddles, SortedList<double, List<WideGeoPointSansBearing>> westwardStraddles, List<List<WideGeoPointSansBearing>> contoursAtEast, List<List<WideGeoPointSansBearing>> contoursAtWest, List<List<WideGeoPointSansBearing>> cutoutsAtEast, List<List<WideGeoPointSansBearing>> cutoutsAtWest, LongitudeCrossing lastCrossing, WideGeoExtent e)
        {
            WideGeoPointSansBearing lastPoint = plist[plist.Count - 1];
            if (lastPoint.X != e.xMin && lastPoint.X != e.xMax)
            {
                throw new ApplicationException("logic error");
            }

            if (lastPoint.X == e.xMin)
            {
                switch (lastCrossing.CrossingType)
                {
                    case LongitudeCrossingType.EastwardCrossingIn:
                    case LongitudeCrossingType.WestTouch:
                        if (lastCrossing.Latitude > lastPoint.Y)
                        {
                            contoursAtWest.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else if (lastCrossing.Latitude < lastPoint.Y)
                        {
                            cutoutsAtWest.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else
                        {
                            throw new ApplicationException("logic error");
                        }
                        break;
                    case LongitudeCrossingType.WestwardCrossingIn:
                    case LongitudeCrossingType.EastTouch:
                        westwardStraddles.Add(plist[0].Y, new List<WideGeoPointSansBearing>(plist));
                        break;
                    default:
                        throw new ApplicationException("logic error");
                }
            }
            else
            {
                switch (lastCrossing.CrossingType)
                {
                    case LongitudeCrossingType.WestwardCrossingIn:
                    case LongitudeCrossingType.EastTouch:
                        if (lastCrossing.Latitude < lastPoint.Y)
                        {
                            contoursAtEast.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else if (lastCrossing.Latitude > lastPoint.Y)
                        {
                            cutoutsAtEast.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else
                        {
                            throw new ApplicationException("logic error");
                        }
                        break;
                    case LongitudeCrossingType.EastwardCrossingIn:
                    case LongitudeCrossingType.WestTouch:
                        eastwardStraddles.Add(plist[0].Y, new List<WideGeoPointSansBearing>(plist));
                        break;
                    default:
                        throw new ApplicationException("logic error");
                }
            }
            plist.Clear();
        }

        /// <summary>
        /// Latitude counterpart. Ending on yMax after SouthwardCrossingIn or NorthTouch gives a
        /// north contour when the event's longitude is east of the end point, and a north cutout
        /// when it is west. NorthwardCrossingIn or SouthTouch give a northward straddle. The yMin
        /// case mirrors this.
        /// </summary>
        private static void HandleLatitudeTerminatePointList(List<WideGeoPointSansBearing> plist, SortedList<double, List<WideGeoPointSansBearing>> southwardStraddles, SortedList<double, List<WideGeoPointSansBearing>> northwardStraddles, List<List<WideGeoPointSansBearing>> contoursAtSouth, List<List<WideGeoPointSansBearing>> contoursAtNorth, List<List<WideGeoPointSansBearing>> cutoutsAtSouth, List<List<WideGeoPointSansBearing>> cutoutsAtNorth, LatitudeCrossing lastCrossing, WideGeoExtent e)
        {
            WideGeoPointSansBearing lastPoint = plist[plist.Count - 1];
            if (lastPoint.Y != e.yMin && lastPoint.Y != e.yMax)
            {
                throw new ApplicationException("logic error");
            }

            if (lastPoint.Y == e.yMax)
            {
                switch (lastCrossing.CrossingType)
                {
                    case LatitudeCrossingType.SouthwardCrossingIn:
                    case LatitudeCrossingType.NorthTouch:
                        if (lastCrossing.Longitude > lastPoint.X)
                        {
                            contoursAtNorth.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else if (lastCrossing.Longitude < lastPoint.X)
                        {
                            cutoutsAtNorth.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else
                        {
                            throw new ApplicationException("logic error");
                        }
                        break;
                    case LatitudeCrossingType.NorthwardCrossingIn:
                    case LatitudeCrossingType.SouthTouch:
                        northwardStraddles.Add(plist[0].X, new List<WideGeoPointSansBearing>(plist));
                        break;
                    default:
                        throw new ApplicationException("logic error");
                }
            }
            else
            {
                switch (lastCrossing.CrossingType)
                {
                    case LatitudeCrossingType.NorthwardCrossingIn:
                    case LatitudeCrossingType.SouthTouch:
                        if (lastCrossing.Longitude < lastPoint.X)
                        {
                            contoursAtSouth.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else if (lastCrossing.Longitude > lastPoint.X)
                        {
                            cutoutsAtSouth.Add(new List<WideGeoPointSansBearing>(plist));
                        }
                        else
                        {
                            throw new ApplicationException("logic error");
                        }
                        break;
                    case LatitudeCrossingType.SouthwardCrossingIn:
                    case LatitudeCrossingType.NorthTouch:
                        southwardStraddles.Add(plist[0].X, new List<WideGeoPointSansBearing>(plist));
                        break;
                    default:
                        throw new ApplicationException("logic error");
                }
            }
            plist.Clear();
        }

        /// <summary>
        /// Turns a ring 180 degrees about (box centre, 0): x becomes 2·centre − x, y becomes −y,
        /// and each bearing turns by 180, e.g. 30 to 210 and 270 to 90, so it still points along
        /// the turned ring. Applying it twice gives back the input.
        /// </summary>
        private static List<WideGeoPointWithBearing> RotateContourAroundCenterOfLongitudeBox(List<WideGeoPointWithBearing> list, WideGeoExtent e)
        {
            List<WideGeoPointWithBearing> rotated = new List<WideGeoPointWithBearing>(list.Count);
            double center = (e.xMax + e.xMin) / 2;
            foreach (WideGeoPointWithBearing p in list)
            {
                double bearing = p.BearingInDegrees >= 180 ? p.BearingInDegrees - 180 : p.BearingInDegrees + 180;
                rotated.Add(new WideGeoPointWithBearing(2 * center - p.X, -p.Y, bearing, p.origin));
            }
            return rotated;
        }

        /// <summary>
        /// Bearing-free version, used by TruncateByLatitude; points keep their origin tag.
        /// </summary>
        private static List<WideGeoPointSansBearing> RotateContourAroundCenterOfLongitudeBox(List<WideGeoPointSansBearing> list, WideGeoExtent e)
        {
            List<WideGeoPointSansBearing> rotated = new List<WideGeoPointSansBearing>(list.Count);
            double center = (e.xMax + e.xMin) / 2;
            foreach (WideGeoPointSansBearing p in list)
            {
                rotated.Add(new WideGeoPointSansBearing(2 * center - p.X, -p.Y, p.origin));
            }
            return rotated;
        }

        /// <summary>
        /// Turns each clipped piece back. The centre is taken from xMin and xMax alone.
        /// </summary>
        private static List<List<WideGeoPointSansBearing>> RotateContoursAroundCenterOfLongitudeBox(List<List<WideGeoPointSansBearing>> lists, double xMin, double xMax)
        {
            List<List<WideGeoPointSansBearing>> rotated = new List<List<WideGeoPointSansBearing>>(lists.Count);
            foreach (List<WideGeoPointSansBearing> list in lists)
            {
                rotated.Add(RotateContourAroundCenterOfLongitudeBox(list, xMin, xMax));
            }
            return rotated;
        }

        private static List<WideGeoPointSansBearing> RotateContourAroundCenterOfLongitudeBox(List<WideGeoPointSansBearing> list, double xMin, double xMax)
        {
            double center = (xMax + xMin) / 2;
            List<WideGeoPointSansBearing> rotated = new List<WideGeoPointSansBearing>(list.Count);
            foreach (WideGeoPointSansBearing p in list)
            {
                rotated.Add(new WideGeoPointSansBearing(2 * center - p.X, -p.Y, p.origin));
            }
            return rotated;
        }

        /// <summary>
        /// Replaces the bearing of a segment lying on a pole, where both ends have latitude 90 or
        /// both have -90. Negative longitudes are raised by 360. The segment counts as westward
        /// (270) when it goes to a smaller longitude, and as eastward (90) otherwise. Example: 170
        /// to -170 reads as 170 to 190, so the result is 90.
        /// </summary>
        private static double GetEquivBearingInDegreesAtPoles(WideGeoPointWithBearing p1, WideGeoPointWithBearing p2)
        {
            if (!((p1.Y == 90 && p2.Y == 90) || (p1.Y == -90 && p2.Y == -90)))
            {
                throw new ArgumentException("only to be called at the poles");
            }
            if (p1.X == p2.X)
            {
                throw new ArgumentException("undefined bearing for same point");
            }

            double lon1 = p1.X;
            double lon2 = p2.X;
            if (lon1 < 0)
            {
                lon1 += 360;
            }
            if (lon2 < 0)
            {
                lon2 += 360;
            }
            return lon1 > lon2 ? 270 : 90;
        }

        /// <summary>
        /// Latitude clipper for one ring, following the plan of TruncateByLongitude with rows in
        /// place of columns. The start is the inward crossing of yMax with the largest start X.
        /// Without one, the inward crossing of yMin with the smallest start X is used after a
        /// 180-degree turn, and the box's latitude limits are negated and swapped to match.
        /// </summary>
        public static List<List<WideGeoPointSansBearing>> TruncateByLatitude(IReadOnlyList<WideGeoPointSansBearing> _list, WideGeoExtent _e)
        {
            WideGeoExtent e = _e;
            bool rotate = false;
            for (int k = 0; k < _list.Count; k++)
            {
                if (_list[k].Y < e.yMin || _list[k].Y > e.yMax)
                {
                    rotate = true;
                    break;
                }
            }
            if (!rotate)
            {
                List<WideGeoPointSansBearing> list = new List<WideGeoPointSansBearing>(_list.Count);
                for (int k = 0; k < _list.Count; k++)
                {
                    list.Add(new WideGeoPointSansBearing(_list[k].X, _list[k].Y, PointOrigin.FromSource));
                }
                return new List<List<WideGeoPointSansBearing>>(new List<WideGeoPointSansBearing>[] { list });
            }

            bool wasRotated = false;
            List<WideGeoPointSansBearing> newlist = null;
            double max = double.MinValue;
            int maxidx = -1;
            for (int k = 0; k < _list.Count; k++)
            {
                WideGeoPointSansBearing curp = _list[k];
                WideGeoPointSansBearing nextp = (k == _list.Count - 1) ? _list[0] : _list[k + 1];
                if ((curp.Y >= e.yMax && nextp.Y < e.yMax) && (curp.X > max))
                {
                    max = curp.X;
                    maxidx = k;
                }
            }

            if (maxidx == -1)
            {
                // start the test from the south
                double min = double.MaxValue;
                int minidx = -1;
                for (int k = 0; k < _list.Count; k++)
                {
                    WideGeoPointSansBearing curp = _list[k];
                    WideGeoPointSansBearing nextp = (k == _list.Count - 1) ? _list[0] : _list[k + 1];
                    if ((curp.Y <= e.yMin && nextp.Y > e.yMin) && (curp.X < min))
                    {
                        min = curp.X;
                        minidx = k;
                    }
                }
                if (minidx > -1)
                {
                    newlist = new List<WideGeoPointSansBearing>(_list.Count);
                    for (int k = minidx; k < _list.Count; k++)
                    {
                        newlist.Add(_list[k]);
                    }
                    for (int k = 0; k < minidx; k++)
                    {
                        newlist.Add(_list[k]);
                    }
                    wasRotated = true;
                    newlist = RotateContourAroundCenterOfLongitudeBox(newlist, e);
                    // With y negated, the old range yMin..yMax becomes −yMax..−yMin; 10..40, for
                    // example, becomes −40..−10.
                    e = new WideGeoExtent(e.xMin, -e.yMax, e.xMax, -e.yMin);
                }
                else
                {
                    // With no inward crossing of either edge, a ring lying wholly at or beyond one
                    // edge yields one null piece, and anything else throws.
                    bool entirelyToTheSouth = true;
                    for (int k = 0; k < _list.Count; k++)
                    {
                        if (_list[k].Y > e.yMin)
                        {
                            entirelyToTheSouth = false;
                            break;
                        }
                    }
                    if (!entirelyToTheSouth)
                    {
                        bool entirelyToTheNorth = true;
                        for (int k = 0; k < _list.Count; k++)
                        {
                            if (_list[k].Y < e.yMax)
                            {
                                entirelyToTheNorth = false;
                                break;
                            }
                        }
                        if (entirelyToTheNorth)
                        {
                            return new List<List<WideGeoPointSansBearing>>(new List<WideGeoPointSansBearing>[1]);
                        }
                        else
                        {
                            throw new NotImplementedException("imposs.");
                        }
                    }
                    else
                    {
                        return new List<List<WideGeoPointSansBearing>>(new List<WideGeoPointSansBearing>[1]);
                    }
                }
            }
            else
            {
                // start the test from the north
                newlist = new List<WideGeoPointSansBearing>(_list.Count);
                for (int k = maxidx; k < _list.Count; k++)
                {
                    newlist.Add(_list[k]);
                }
                for (int k = 0; k < maxidx; k++)
                {
                    newlist.Add(_list[k]);
                }
            }
            // e may be the turned extent here. Turning back needs only its xMin and xMax, which
            // the turn left unchanged.
            List<List<WideGeoPointSansBearing>> prelist = TruncateByLatitudeWhereExistsEntryPointFromNorth(e, newlist);
            if (wasRotated)
            {
                return RotateContoursAroundCenterOfLongitudeBox(prelist, e.xMin, e.xMax);
            }
            else
            {
                return prelist;
            }
        }

        /// <summary>
        /// Per-part latitude clip, with the same filtering of pieces as the longitude version.
        /// </summary>
        public static WideGeoContourSansBearing TruncateByLatitude(WideGeoContourSansBearing c, WideGeoExtent e)
        {
            WideGeoContourSansBearing pc = new WideGeoContourSansBearing();
            pc.Parts = new List<WideGeoContourPartSansBearing>(c.Parts.Count);
            foreach (WideGeoContourPartSansBearing wp in c.Parts)
            {
                foreach (List<WideGeoPointSansBearing> preslist in TruncateByLatitude(wp.Points, e))
                {
                    if (preslist != null && preslist.Count > 2)
                    {
                        if (GetAreaSigned(preslist) != 0)
                        {
                            WideGeoContourPartSansBearing cp = new WideGeoContourPartSansBearing();
                            cp.Points = preslist;
                            pc.Parts.Add(cp);
                        }
                    }
                }
            }
            return pc;
        }

        /// <summary>
        /// Finds where segment p1–p2 meets the meridian at longitude. It returns a point on that
        /// meridian tagged FromTruncatingByLongitude, or FromSource when an endpoint already lies
        /// on it. Equal X values throw, as does a meridian not strictly between the ends. The
        /// geodesic intersection is tried first on a copy shifted by the date-line caps; if
        /// IdwmUtil finds none, a planar estimate is used.
        /// </summary>
        private static WideGeoPointSansBearing GetIntersectionBetweenSegmentAndLongitude(WideGeoPointWithBearing p1, WideGeoPointWithBearing p2, double longitude)
        {
            if (p1.X == p2.X)
            {
                throw new ArgumentException();
            }
            // At a pole every longitude is the same point, so the answer is the pole at the
            // requested longitude.
            if ((p1.Y == 90 && p2.Y == 90) || (p1.Y == -90 && p2.Y == -90))
            {
                return new WideGeoPointSansBearing(longitude, p1.Y, (p1.X == longitude || p2.X == longitude) ? PointOrigin.FromSource : PointOrigin.FromTruncatingByLongitude);
            }
            if (p1.X == longitude)
            {
                return new WideGeoPointSansBearing(p1.X, p1.Y, PointOrigin.FromSource);
            }
            if (p2.X == longitude)
            {
                return new WideGeoPointSansBearing(p2.X, p2.Y, PointOrigin.FromSource);
            }
            // Past the endpoint checks, the meridian must lie strictly between the two longitudes.
            if (p1.X < p2.X && (longitude >= p2.X || longitude <= p1.X))
            {
                throw new ArgumentException();
            }
            if (p1.X > p2.X && (longitude <= p2.X || longitude >= p1.X))
            {
                throw new ArgumentException();
            }

            double minX = Math.Min(p1.X, p2.X);
            double maxX = Math.Max(p1.X, p2.X);
            double shift = 0;
            // A segment spanning 360 degrees or more cannot be brought inside ±179 by a single
            // shift.
            if (maxX - minX >= 360)
            {
                throw new ArgumentException("cannot shift");
            }
            // The shift keeps the ends within ±179. The returned point uses the unshifted
            // longitude, so only its latitude comes from the shifted geometry.
            if (maxX > ALMOST_DATELINE_FROM_EAST)
            {
                shift = ALMOST_DATELINE_FROM_EAST - maxX;
            }
            else if (minX < ALMOST_DATELINE_FROM_WEST)
            {
                shift = ALMOST_DATELINE_FROM_WEST - minX;
            }

            GeoPoint gp1 = GeoPoint.FromDegrees(p1.X + shift, p1.Y);
            GeoPoint gp2 = GeoPoint.FromDegrees(p2.X + shift, p2.Y);
            double azm;
            // The meridian is passed as a segment from the south pole to the north pole at the
            // shifted longitude.
            GeoPoint intersection = GetIntersectionFromPointAndBearingToSegment(gp1, gp2, GeoPoint.FromDegrees(longitude + shift, -90), GeoPoint.FromDegrees(longitude + shift, 90), out azm);
            if (intersection == null)
            {
                // Planar fallback. angle is the segment's direction in the X/Y plane, and offset
                // is |tan(angle)| times the X distance to the meridian, i.e. the change in Y at
                // the meridian. Example: p1 10,0, p2 20,5 and meridian 14 give angle 26.57° and
                // offset 4 × 0.5 = 2, so the point is 14, 2 when p1's bearing is northward.
                double angle;
                if (p2.X > p1.X)
                {
                    angle = GetDegree(Math.Atan((p2.Y - p1.Y) / (p2.X - p1.X)));
                }
                else if (p2.X < p1.X)
                {
                    if (p2.Y >= p1.Y)
                    {
                        angle = 180 - GetDegree(Math.Atan((p2.Y - p1.Y) / (p1.X - p2.X)));
                    }
                    else
                    {
                        angle = -180 + GetDegree(Math.Atan((p1.Y - p2.Y) / (p1.X - p2.X)));
                    }
                }
                else
                {
                    throw new ApplicationException("we are on the longitude, duh!");
                }

                double cos = Math.Cos(GetRadians(angle));
                double offset = (longitude - p1.X) * Math.Sqrt(1 - Math.Pow(cos, 2)) / cos;
                if (offset < 0)
                {
                    throw new ApplicationException("expecting offset to always be positive");
                }
                // Within the segment's Y range, the offset is applied up or down according to p1's
                // bearing, where northward means 90 or less, or 270 or more. Otherwise Y comes
                // from a linear formula over the lowest and highest ends.
                if (offset < Math.Abs(p1.Y - p2.Y))
                {
                    if (p1.BearingInDegrees <= 90 || p1.BearingInDegrees >= 270)
                    {
                        intersection = GeoPoint.FromDegrees(longitude + shift, p1.Y + offset);
                    }
                    else
                    {
                        intersection = GeoPoint.FromDegrees(longitude + shift, p1.Y - offset);
                    }
                }
                else
                {
                    double minY = Math.Min(p1.Y, p2.Y);
                    double maxY = Math.Max(p1.Y, p2.Y);
                    return new WideGeoPointSansBearing(longitude, (longitude - minX) / (maxX - minX) * (maxY - minY) + minY, PointOrigin.FromTruncatingByLongitude);
                }
            }
            return new WideGeoPointSansBearing(longitude, intersection.LatitudeAsDegrees, PointOrigin.FromTruncatingByLongitude);
        }

        /// <summary>
        /// Finds where segment p1–p2 meets the parallel at latitudeAsDegrees. Points of Unknown
        /// origin throw, a horizontal segment throws, and an endpoint on the parallel is returned
        /// with its own origin. Otherwise the parallel must lie strictly between the ends. The
        /// segment is shifted by the date-line caps and intersected geodesically with the parallel
        /// between its X limits, then the shift is undone. The result is tagged
        /// FromTruncatingByLatitude.
        /// </summary>
        private static WideGeoPointSansBearing GetIntersectionBetweenSegmentAndLatitude(WideGeoPointSansBearing p1, WideGeoPointSansBearing p2, double latitudeAsDegrees)
        {
            if (p1.origin == PointOrigin.Unknown || p2.origin == PointOrigin.Unknown)
            {
                throw new ApplicationException("logic error");
            }
            if (p1.Y == p2.Y)
            {
                throw new ArgumentException();
            }
            if (p1.Y == latitudeAsDegrees)
            {
                return new WideGeoPointSansBearing(p1.X, p1.Y, p1.origin);
            }
            if (p2.Y == latitudeAsDegrees)
            {
                return new WideGeoPointSansBearing(p2.X, p2.Y, p2.origin);
            }
            if (p1.Y < p2.Y && (latitudeAsDegrees >= p2.Y || latitudeAsDegrees <= p1.Y))
            {
                throw new ArgumentException();
            }
            if (p1.Y > p2.Y && (latitudeAsDegrees <= p2.Y || latitudeAsDegrees >= p1.Y))
            {
                throw new ArgumentException();
            }

            double minX = Math.Min(p1.X, p2.X);
            double maxX = Math.Max(p1.X, p2.X);
            double shift = 0;
            if (maxX - minX >= 360)
            {
                throw new ArgumentException("cannot shift");
            }
            if (maxX > ALMOST_DATELINE_FROM_EAST)
            {
                shift = ALMOST_DATELINE_FROM_EAST - maxX;
            }
            else if (minX < ALMOST_DATELINE_FROM_WEST)
            {
                shift = ALMOST_DATELINE_FROM_WEST - minX;
            }

            GeoPoint intersection;
            // A segment along a meridian meets the parallel at its own longitude.
            if (maxX == minX)
            {
                intersection = GeoPoint.FromDegrees(p1.X + shift, latitudeAsDegrees);
            }
            else
            {
                GeoPoint gp1 = GeoPoint.FromDegrees(p1.X + shift, p1.Y);
                GeoPoint gp2 = GeoPoint.FromDegrees(p2.X + shift, p2.Y);
                double azm;
                intersection = GetIntersectionFromPointAndBearingToSegment(gp1, gp2, GeoPoint.FromDegrees(minX + shift, latitudeAsDegrees), GeoPoint.FromDegrees(maxX + shift, latitudeAsDegrees), out azm);
                if (intersection == null)
                {
                    // When IdwmUtil finds no crossing, a segment within 0.053 degrees of due north
                    // or due south is interpolated linearly instead. Example: 5,10 to 5.001,20 at
                    // latitude 15 gives X = 0.001 × 5 / 10 + 5 = 5.0005.
                    double tolerance = 0.053;
                    if (azm <= tolerance || (azm >= 180 - tolerance && azm <= 180 + tolerance) || azm >= 360 - tolerance)
                    {
                        // nearly vertical segment, interpolate linearly
                        intersection = GeoPoint.FromDegrees((p2.X - p1.X) * (latitudeAsDegrees - p1.Y) / (p2.Y - p1.Y) + p1.X + shift, latitudeAsDegrees);
                    }
                    else
                    {
                        throw new ApplicationException("IDWM has failed for an angle that is off vertical by more than " + tolerance + " degrees");
                    }
                }
                else if (intersection.LatitudeAsDegrees != latitudeAsDegrees)
                {
                    // The geodesic result is snapped to the requested latitude, because
                    // HandleLatitudeTerminatePointList tests run ends against yMin and yMax by
                    // exact equality.
                    intersection = GeoPoint.FromDegrees(intersection.LongitudeAsDegrees, latitudeAsDegrees);
                }
            }
            return new WideGeoPointSansBearing(intersection.LongitudeAsDegrees - shift, latitudeAsDegrees, PointOrigin.FromTruncatingByLatitude);
        }

        /// <summary>
        /// Takes the distance and azimuth from p1 to p2 from IdwmUtil.GEOPPDA and passes them, with
        /// p1 and the target segment's ends in radians, to IdwmUtil.GEOCGLCO. A null or empty
        /// answer means no crossing and returns null. A two-value answer is read as longitude and
        /// latitude in radians, and any other length throws. azm is always set, and the latitude
        /// helper uses it for its near-vertical test.
        /// </summary>
        private static GeoPoint GetIntersectionFromPointAndBearingToSegment(GeoPoint p1, GeoPoint p2, GeoPoint pSegmentStart, GeoPoint pSegmentEnd, out double azm)
        {
            double lon = p1.LongitudeAsRadians;
            double lat = p1.LatitudeAsRadians;
            double distance;
            IdwmUtil.GEOPPDA(p1.LongitudeAsRadians, p1.LatitudeAsRadians, p2.LongitudeAsRadians, p2.LatitudeAsRadians, out distance, out azm);

            double[] segment = new double[] { pSegmentStart.LongitudeAsRadians, pSegmentStart.LatitudeAsRadians, pSegmentEnd.LongitudeAsRadians, pSegmentEnd.LatitudeAsRadians };
            double[] crossing = IdwmUtil.GEOCGLCO(lon, lat, distance, azm, segment);
            if (crossing == null || crossing.Length == 0)
            {
                return null;
            }
            if (crossing.Length == 2)
            {
                return GeoPoint.FromRadians(crossing[0], crossing[1]);
            }
            throw new ApplicationException("unexpected extra crossing");
        }

        /// <summary>
        /// Bounding box by plain minimum and maximum. An empty sequence leaves the start values,
        /// with each minimum at double.MaxValue and each maximum at double.MinValue. Wide points
        /// may exceed 180, and the box follows them.
        /// </summary>
        public static ProjectedExtent GetExtent(IEnumerable<ProjectedPoint> Points)
        {
            double yMin = double.MaxValue;
            double xMin = double.MaxValue;
            double yMax = double.MinValue;
            double xMax = double.MinValue;
            foreach (ProjectedPoint p in Points)
            {
                yMin = Math.Min(yMin, p.Y);
                yMax = Math.Max(yMax, p.Y);
                xMin = Math.Min(xMin, p.X);
                xMax = Math.Max(xMax, p.X);
            }
            return new ProjectedExtent(xMin, yMin, xMax, yMax);
        }

        public static WideGeoExtent GetExtent(IEnumerable<WideGeoPointWithBearing> Points)
        {
            double yMin = double.MaxValue;
            double xMin = double.MaxValue;
            double yMax = double.MinValue;
            double xMax = double.MinValue;
            foreach (WideGeoPointWithBearing p in Points)
            {
                yMin = Math.Min(yMin, p.Y);
                yMax = Math.Max(yMax, p.Y);
                xMin = Math.Min(xMin, p.X);
                xMax = Math.Max(xMax, p.X);
            }
            return new WideGeoExtent(xMin, yMin, xMax, yMax);
        }

        public static WideGeoExtent GetExtent(IEnumerable<WideGeoPointSansBearing> Points)
        {
            double yMin = double.MaxValue;
            double xMin = double.MaxValue;
            double yMax = double.MinValue;
            double xMax = double.MinValue;
            foreach (WideGeoPointSansBearing p in Points)
            {
                yMin = Math.Min(yMin, p.Y);
                yMax = Math.Max(yMax, p.Y);
                xMin = Math.Min(xMin, p.X);
                xMax = Math.Max(xMax, p.X);
            }
            return new WideGeoExtent(xMin, yMin, xMax, yMax);
        }

        /// <summary>
        /// Turns up to two ring contours into wide form and returns one or two candidate pairs;
        /// three or more contours throw. The first pair is always returned. When exactly one of two
        /// contours crosses the date line, the other may need +360 to sit beside it. Without
        /// overlap, the shifted copy replaces it in the first pair if the shift creates an overlap.
        /// With an existing overlap that survives the shift, a second pair holding the shifted copy
        /// is added.
        /// </summary>
        public static List<List<WideGeoContourWithBearing>> ConvertToWidesAndAddAnotherPairOfContoursWithOneShiftedBy360IfWrappingAroundTheGlobe(List<GeoContourWithBearing> cs, bool isATA)
        {
            List<List<WideGeoContourWithBearing>> result = new List<List<WideGeoContourWithBearing>>();
            if (cs.Count > 2)
            {
                throw new NotImplementedException();
            }

            bool anyCrossing = false;
            bool[] hasCrossing = new bool[cs.Count];
            List<WideGeoContourWithBearing> wides = new List<WideGeoContourWithBearing>(cs.Count);
            for (int k = 0; k < cs.Count; k++)
            {
                bool crossing;
                wides.Add(ConvertToWide(cs[k], isATA, out crossing));
                hasCrossing[k] = crossing;
                if (crossing)
                {
                    anyCrossing = true;
                }
            }
            result.Add(wides);

            if (cs.Count == 2 && anyCrossing && hasCrossing[0] != hasCrossing[1])
            {
                WideGeoExtent crossingExtent = hasCrossing[0] ? wides[0].WideExtent : wides[1].WideExtent;
                WideGeoExtent otherExtent = hasCrossing[0] ? wides[1].WideExtent : wides[0].WideExtent;
                // Example: a crossing extent of 170..190 and another extent of -175..-165 do not
                // overlap. Shifted to 185..195 they do, so the other contour is replaced by its
                // +360 copy.
                if (!otherExtent.Overlaps(crossingExtent))
                {
                    otherExtent = new WideGeoExtent(otherExtent.xMin + 360, otherExtent.yMin, otherExtent.xMax + 360, otherExtent.yMax);
                    if (otherExtent.Overlaps(crossingExtent))
                    {
                        if (hasCrossing[0])
                        {
                            wides[1] = WideGeoContourWithBearing.Shift(wides[1], 360);
                        }
                        else
                        {
                            wides[0] = WideGeoContourWithBearing.Shift(wides[0], 360);
                        }
                    }
                }
                else
                {
                    // Copying the list lets the shifted copy replace one entry without changing
                    // the first pair.
                    List<WideGeoContourWithBearing> shiftedPair = new List<WideGeoContourWithBearing>(wides);
                    otherExtent = new WideGeoExtent(otherExtent.xMin + 360, otherExtent.yMin, otherExtent.xMax + 360, otherExtent.yMax);
                    if (otherExtent.Overlaps(crossingExtent))
                    {
                        if (hasCrossing[0])
                        {
                            shiftedPair[1] = WideGeoContourWithBearing.Shift(shiftedPair[1], 360);
                        }
                        else
                        {
                            shiftedPair[0] = WideGeoContourWithBearing.Shift(shiftedPair[0], 360);
                        }
                        result.Add(shiftedPair);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Runs the date-line unwrapping on each part; hasDateLineCrossing becomes true if any part
        /// crosses. Each part is converted on its own, so a part that does not cross keeps its
        /// plain longitudes even when another part was unwrapped.
        /// </summary>
        public static WideGeoContourWithBearing ConvertToWide(GeoContourWithBearing c, bool isATA, out bool hasDateLineCrossing)
        {
            hasDateLineCrossing = false;
            WideGeoContourWithBearing wide = new WideGeoContourWithBearing();
            wide.Parts = new List<WideGeoContourPartWithBearing>(c.Parts.Count);
            for (int i = 0; i < c.Parts.Count; i++)
            {
                GeoContourPartWithBearing part = c.Parts[i];
                WideGeoContourPartWithBearing widePart = new WideGeoContourPartWithBearing();
                List<WideGeoPointWithBearing> widePoints = new List<WideGeoPointWithBearing>();
                if (CheckForDateLineCrossingAndMakeBigExtentIfNecessary(part.Points, widePoints, isATA))
                {
                    hasDateLineCrossing = true;
                }
                widePart.AddPoints(widePoints);
                wide.Parts.Add(widePart);
            }
            return wide;
        }

        /// <summary>
        /// One GeoContour per wide contour, built by its constructor.
        /// </summary>
        public static List<GeoContour> ForceToGeoContours(List<WideGeoContourSansBearing> pcs)
        {
            List<GeoContour> gcs = new List<GeoContour>(pcs.Count);
            foreach (WideGeoContourSansBearing pc in pcs)
            {
                gcs.Add(new GeoContour(pc));
            }
            return gcs;
        }

        /// <summary>
        /// Densifies every contour into a new list; the input sequence is enumerated once.
        /// </summary>
        public static IEnumerable<GeoContourWithBearing> IncreaseResolution(IEnumerable<GeoContourWithBearing> cs, double resolution)
        {
            List<GeoContourWithBearing> result = new List<GeoContourWithBearing>();
            foreach (GeoContourWithBearing c in cs)
            {
                result.Add(IncreaseResolution(c, resolution));
            }
            return result;
        }

        public static GeoContourWithBearing IncreaseResolution(GeoContourWithBearing c, double resolution)
        {
            GeoContourWithBearing result = new GeoContourWithBearing();
            result.Parts = new List<GeoContourPartWithBearing>(c.Parts.Count);
            foreach (GeoContourPartWithBearing part in c.Parts)
            {
                GeoContourPartWithBearing newPart = new GeoContourPartWithBearing();
                newPart.Points = IncreaseContourResolution(part.Points, resolution);
                result.Parts.Add(newPart);
            }
            return result;
        }

        /// <summary>
        /// Inserts points along each segment, including the closing one from the last point to the
        /// first, whenever the segment's length from IdwmUtil.GEOPPDA exceeds 1.5 × resolution.
        /// Points are placed at resolution, 2 × resolution and so on along the segment's starting
        /// azimuth while shorter than its length. They carry that azimuth as bearing, with origin
        /// FromIncresedResolutionGreatCircle. Example with resolution 1: length 1.4 adds nothing, 2
        /// adds one point and 3.2 adds three. The input must be open and in geographic range.
        /// </summary>
        private static List<GeoPointWithBearing> IncreaseContourResolution(List<GeoPointWithBearing> _pts, double resolution)
        {
            double maxSegmentLength = resolution * 1.5;
            List<GeoPointWithBearing> pts = new List<GeoPointWithBearing>(_pts.Count + 1);
            pts.AddRange(_pts);
            if (_pts[0].LongitudeAsDegrees == _pts[_pts.Count - 1].LongitudeAsDegrees && _pts[0].LatitudeAsDegrees == _pts[_pts.Count - 1].LatitudeAsDegrees)
            {
                throw new ApplicationException("expecting to work with unique points in contour");
            }

            List<GeoPointWithBearing> result = new List<GeoPointWithBearing>(pts.Count);
            AddNoDuplicates(result, pts[0]);
            for (int i = 0; i < pts.Count; i++)
            {
                double distance = 0;
                double azm = 0;
                GeoPointWithBearing fromP = pts[i];
                GeoPointWithBearing toP = i < pts.Count - 1 ? pts[i + 1] : pts[0];

                if (fromP.LongitudeAsDegrees < -180 || fromP.LongitudeAsDegrees > 180 || fromP.LatitudeAsDegrees < -90 || fromP.LatitudeAsDegrees > 90 ||
                    toP.LongitudeAsDegrees < -180 || toP.LongitudeAsDegrees > 180 || toP.LatitudeAsDegrees < -90 || toP.LatitudeAsDegrees > 90)
                {
                    throw new ApplicationException("points out of range for increasing resolution");
                }

                IdwmUtil.GEOPPDA(fromP.LongitudeAsRadians, fromP.LatitudeAsRadians, toP.LongitudeAsRadians, toP.LatitudeAsRadians, out distance, out azm);
                // Only segments longer than 1.5 × resolution are split, and resolution is compared
                // in the same unit as the GEOPPDA distance.
                if (distance > maxSegmentLength)
                {
                    double step = resolution;
                    do
                    {
                        double lonRad = 0;
                        double latRad = 0;
                        // Each new point is reached from fromP along the segment's starting
                        // azimuth at distance step, using IdwmUtil.GEOPDAP. Its radian output is
                        // converted back to degrees.
                        IdwmUtil.GEOPDAP(fromP.LongitudeAsRadians, fromP.LatitudeAsRadians, step, azm, out lonRad, out latRad);
                        GeoPointWithBearing newPoint = GeoPointWithBearing.FromDegrees(GetDegree(lonRad), GetDegree(latRad), azm, PointOrigin.FromIncresedResolutionGreatCircle);
                        // A new point equal to the last or first kept point throws.
                        AddNoDuplicates(result, newPoint);
                        step += resolution;
                    } while (step < distance);
                }
                // The closing segment ends at the first point, which is already in result, so it
                // is not added again.
                if (i < pts.Count - 1)
                {
                    AddNoDuplicates(result, toP);
                }
            }
            return result;
        }

        /// <summary>
        /// True as soon as any contour has a point equal to its neighbour.
        /// </summary>
        public static bool HasDuplicates(IEnumerable<GeoContour> cs)
        {
            foreach (GeoContour c in cs)
            {
                if (HasDuplicates(c))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(IEnumerable<ProjectedContour> cs)
        {
            foreach (ProjectedContour c in cs)
            {
                if (HasDuplicates(c))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(IEnumerable<WideGeoContourWithBearing> cs)
        {
            foreach (WideGeoContourWithBearing c in cs)
            {
                if (HasDuplicates(c))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(IEnumerable<WideGeoContourSansBearing> cs)
        {
            foreach (WideGeoContourSansBearing c in cs)
            {
                if (HasDuplicates(c))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(IEnumerable<GeoContourWithBearing> cs)
        {
            foreach (GeoContourWithBearing c in cs)
            {
                if (HasDuplicates(c))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(GeoContour c)
        {
            foreach (GeoContourPart part in c.Parts)
            {
                if (HasDuplicateGeoPoints<GeoPoint>(part.Points))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(ProjectedContour c)
        {
            foreach (ProjectedContourPart part in c.Parts)
            {
                if (HasDuplicatePoints<ProjectedPoint>(part.Points))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(WideGeoContourWithBearing c)
        {
            foreach (WideGeoContourPartWithBearing part in c.Parts)
            {
                if (HasDuplicatePoints<WideGeoPointWithBearing>(part.Points))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(WideGeoContourSansBearing c)
        {
            foreach (WideGeoContourPartSansBearing part in c.Parts)
            {
                if (HasDuplicatePoints<WideGeoPointSansBearing>(part.Points))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasDuplicates(GeoContourWithBearing c)
        {
            foreach (GeoContourPartWithBearing part in c.Parts)
            {
                if (HasDuplicateGeoPoints<GeoPointWithBearing>(part.Points))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Compares each point with the next one, wrapping from the last point to the first. A ring
        /// written closed therefore counts as having duplicates, a one-point list compares with
        /// itself and is true, and an empty list is false. Equality holds when both coordinates
        /// match in degrees, or both match in radians.
        /// </summary>
        public static bool HasDuplicateGeoPoints<T>(List<T> list) where T : GeoPoint
        {
            for (int i = 0; i < list.Count; i++)
            {
                T current = list[i];
                T next = list[i == list.Count - 1 ? 0 : i + 1];
                if ((current.LatitudeAsDegrees == next.LatitudeAsDegrees && current.LongitudeAsDegrees == next.LongitudeAsDegrees) ||
                    (current.LatitudeAsRadians == next.LatitudeAsRadians && current.LongitudeAsRadians == next.LongitudeAsRadians))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Same neighbour test on exact X and Y.
        /// </summary>
        public static bool HasDuplicatePoints<T>(IReadOnlyList<T> list) where T : ProjectedPoint
        {
            for (int i = 0; i < list.Count; i++)
            {
                T current = list[i];
                T next = list[i == list.Count - 1 ? 0 : i + 1];
                if (current.X == next.X && current.Y == next.Y)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Splits a wide extent into a grid whose cells are no wider or taller than
        /// maxRectangleSideSizeInDegrees, with equal cells along each axis. Example: X 0..25 and Y
        /// 0..8 with a limit of 10 give X limits 0, 8.33, 16.67, 25 and Y limits 0, 8, so three
        /// cells. Cells are listed with X outer and Y inner. An extent already within the limit is
        /// returned alone.
        /// </summary>
        public static List<WideGeoExtent> SubdivideWideGeoExtent(WideGeoExtent be, double maxRectangleSideSizeInDegrees)
        {
            if (be.xMax - be.xMin <= maxRectangleSideSizeInDegrees && be.yMax - be.yMin <= maxRectangleSideSizeInDegrees)
            {
                return new List<WideGeoExtent>(new WideGeoExtent[] { be });
            }

            List<double> xLimits = GetLimitsOfGeoExtentRectangles(be.xMin, be.xMax, maxRectangleSideSizeInDegrees);
            List<double> yLimits = GetLimitsOfGeoExtentRectangles(be.yMin, be.yMax, maxRectangleSideSizeInDegrees);
            List<WideGeoExtent> extents = new List<WideGeoExtent>((xLimits.Count - 1) * (yLimits.Count - 1));
            for (int i = 0; i < xLimits.Count - 1; i++)
            {
                for (int k = 0; k < yLimits.Count - 1; k++)
                {
                    extents.Add(new WideGeoExtent(xLimits[i], yLimits[k], xLimits[i + 1], yLimits[k + 1]));
                }
            }
            return extents;
        }

        /// <summary>
        /// Returns the cut values along one axis, including both ends; an axis within the limit
        /// gets just min and max.
        /// </summary>
        private static List<double> GetLimitsOfGeoExtentRectangles(double min, double max, double maxRectangleSideSizeInDegrees)
        {
            List<double> limits = null;
            if (max - min > maxRectangleSideSizeInDegrees)
            {
                limits = GetSimpleIntermediateValues(min, max, maxRectangleSideSizeInDegrees);
                // The first inner cut must lie above min and the last below max, so that no limit
                // repeats an end.
                if (limits[0] > min)
                {
                    limits.Insert(0, min);
                }
                else
                {
                    throw new ApplicationException("logic error");
                }
                if (limits[limits.Count - 1] < max)
                {
                    limits.Add(max);
                }
                else
                {
                    throw new ApplicationException("logic error");
                }
            }
            else
            {
                limits = new List<double>(new double[] { min, max });
            }
            return limits;
        }

        /// <summary>
        /// Divides min..max into the fewest equal intervals no longer than maxDelta and returns the
        /// inner cut points. Example: 0..25 with 10 gives ceil(2.5) = 3 intervals of 8.333..., so
        /// the cuts are 8.333... and 16.666.... A range equal to maxDelta gives one interval and
        /// throws; the caller only calls for longer ranges.
        /// </summary>
        private static List<double> GetSimpleIntermediateValues(double min, double max, double maxDelta)
        {
            if (max <= min)
            {
                throw new ArgumentException();
            }
            if (max - min < maxDelta)
            {
                throw new ApplicationException("logic error");
            }
            if (maxDelta <= 0)
            {
                throw new ArgumentException();
            }

            int nbIntervals = (int)Math.Ceiling((max - min) / maxDelta);
            int nbValues = nbIntervals - 1;
            if (nbValues == 0)
            {
                throw new ApplicationException("logic error or special problem values for min/max");
            }
            double delta = (max - min) / nbIntervals;
            List<double> values = new List<double>(nbValues);
            for (int k = 0; k < nbValues; k++)
            {
                values.Add(min + (k + 1) * delta);
            }
            return values;
        }

        /// <summary>
        /// Drops the parts that IsSliver flags. A null contour throws, and an empty one is returned
        /// as the same instance. Kept parts are shared with the input, not copied.
        /// </summary>
        public static GeoContourWithBearing RemoveSlivers(GeoContourWithBearing c)
        {
            if (c == null)
            {
                throw new ArgumentException();
            }
            if (c.IsEmpty)
            {
                return c;
            }

            GeoContourWithBearing result = new GeoContourWithBearing();
            foreach (GeoContourPartWithBearing part in c.Parts)
            {
                if (!IsSliver(part))
                {
                    result.Parts.Add(part);
                }
            }
            return result;
        }

        /// <summary>
        /// A part needs at least three points. Its bearings are sorted and tested with
        /// MathUtils.AreAllValuesWithinTolerance. The part is a sliver if all but the smallest, or
        /// all but the largest, pass at 0.09, or, for an even count, if either half passes at
        /// 0.0142.
        /// </summary>
        private static bool IsSliver(GeoContourPartWithBearing part)
        {
            if (part.Points == null || part.Points.Count < 3)
            {
                throw new ArgumentException();
            }

            List<double> bearings = part.Points.Select(pt => pt.BearingInDegrees).ToList();
            bearings.Sort();

            double tolerance = 0.09;
            List<double> withoutFirst = new List<double>(bearings);
            withoutFirst.RemoveAt(0);
            if (MathUtils.AreAllValuesWithinTolerance(withoutFirst, tolerance))
            {
                return true;
            }

            List<double> withoutLast = new List<double>(bearings);
            withoutLast.RemoveAt(withoutLast.Count - 1);
            if (MathUtils.AreAllValuesWithinTolerance(withoutLast, tolerance))
            {
                return true;
            }

            if (bearings.Count % 2 == 0)
            {
                double halfTolerance = 0.0142;
                List<double> firstHalf = new List<double>(bearings.Count / 2);
                for (int k = 0; k < bearings.Count / 2; k++)
                {
                    firstHalf.Add(bearings[k]);
                }
                if (MathUtils.AreAllValuesWithinTolerance(firstHalf, halfTolerance))
                {
                    return true;
                }

                List<double> secondHalf = new List<double>(bearings.Count / 2);
                for (int k = bearings.Count / 2; k < bearings.Count; k++)
                {
                    secondHalf.Add(bearings[k]);
                }
                if (MathUtils.AreAllValuesWithinTolerance(secondHalf, halfTolerance))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Thins every part with the part-level method. A null contour throws, and an empty one
        /// gives a new empty contour. A part that comes back with fewer than three points throws.
        /// </summary>
        public static GeoContourWithBearing DecreaseResolution(GeoContourWithBearing c)
        {
            if (c == null)
            {
                throw new ArgumentException();
            }

            GeoContourWithBearing result = new GeoContourWithBearing();
            if (c.IsEmpty)
            {
                return result;
            }

            foreach (GeoContourPartWithBearing part in c.Parts)
            {
                GeoContourPartWithBearing decreased = DecreaseResolution(part);
                if (decreased != null && decreased.Points != null && decreased.Points.Count >= 3)
                {
                    result.Parts.Add(decreased);
                }
                else
                {
                    throw new ApplicationException("invalid part");
                }
            }
            return result;
        }

        /// <summary>
        /// Removes points added by IncreaseContourResolution. The output starts at the first
        /// FromSource point and keeps, in ring order, every FromSource and FromTatuk point. A
        /// FromIncresedResolutionGreatCircle point is dropped when its bearing is within
        /// INCREASE_RESOLUTION_TOLERANCE of the last kept point's bearing, and throws otherwise.
        /// IncreaseContourResolution gives inserted points their segment start's azimuth. Example:
        /// T, S1, G, S2 gives S1, S2, T.
        /// </summary>
        private static GeoContourPartWithBearing DecreaseResolution(GeoContourPartWithBearing part)
        {
            if (part == null)
            {
                throw new ArgumentException();
            }

            GeoContourPartWithBearing result = new GeoContourPartWithBearing();
            int? firstSourceIdx = null;
            for (int k = 0; k < part.Points.Count; k++)
            {
                if (part.Points[k].origin == PointOrigin.FromSource)
                {
                    firstSourceIdx = k;
                    break;
                }
            }

            // With no FromSource point, the part is returned as is, as the same instance, but only
            // when every point is FromTatuk.
            if (!firstSourceIdx.HasValue)
            {
                if (part.Points.Any(p => p.origin != PointOrigin.FromTatuk))
                {
                    throw new ApplicationException("expecting at least one original point");
                }
                return part;
            }

            // start right after the first original point and wrap around
            List<GeoPointWithBearing> remaining = new List<GeoPointWithBearing>(part.Points.Count - 1);
            for (int k = firstSourceIdx.Value + 1; k < part.Points.Count; k++)
            {
                remaining.Add(part.Points[k]);
            }
            for (int k = 0; k < firstSourceIdx.Value; k++)
            {
                remaining.Add(part.Points[k]);
            }

            // The first source point opens the result and sets the bearing that the following
            // inserted points are compared against.
            result.Points.Add(part.Points[firstSourceIdx.Value]);
            double lastBearing = result.Points[0].BearingInDegrees;
            foreach (GeoPointWithBearing pt in remaining)
            {
                if (pt.origin == PointOrigin.FromSource || pt.origin == PointOrigin.FromTatuk)
                {
                    result.Points.Add(pt);
                    lastBearing = pt.BearingInDegrees;
                }
                else if (pt.origin == PointOrigin.FromIncresedResolutionGreatCircle)
                {
                    double delta = Math.Abs(lastBearing - pt.BearingInDegrees);
                    if (delta > INCREASE_RESOLUTION_TOLERANCE)
                    {
                        throw new ApplicationException("decrease resolution delta = " + delta);
                    }
                }
                else if (pt.origin == PointOrigin.FromIncreasedResolutionLatitude || pt.origin == PointOrigin.FromTruncatingByLatitude || pt.origin == PointOrigin.FromTruncatingByLongitude)
                {
                    throw new ApplicationException("unexpected values for origin");
                }
                else
                {
                    throw new ApplicationException("unexpected value for origin: " + pt.origin);
                }
            }

            // Thinning must leave a ring of at least three points.
            if (result.Points.Count < 3)
            {
                throw new ApplicationException("unexpected condition");
            }
            return result;
        }
    }
}
