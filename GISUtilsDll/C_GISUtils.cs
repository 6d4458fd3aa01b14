/*
 * Computes the intersection, difference or union of two geographic contours, read either from a
 * file path or from contour text held in memory. Every public entry point leads into a chain of
 * _PerformOperation overloads. The first reads the file. The second derives a "name.result.ext"
 * path and may write the output there. The third parses, validates, computes and formats the
 * result. Failures are not thrown to callers: they come back as a string starting with "ERROR:".
 * The static resultFile field holds the derived output path, and every call and instance shares
 * it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using brivodex.br.utils;
using System.IO;

namespace GISUtilsDll
{
    public class C_GISUtils : IMyInterface
    {
        private const string INTERSECT_UNPROJECTED = "-intersectUnprojected";
        private const string DIFFERENCE_UNPROJECTED = "-differenceUnprojected";
        private const string UNION_UNPROJECTED = "-unionUnprojected";
        /// <summary>
        /// Shared by all calls. The path-based overload first sets it to the input file name. The
        /// next overload replaces it with the full result path before WriteAllText uses it.
        /// </summary>
        private static string resultFile = null;
        /// <summary>
        /// Creates a new instance and returns its IMyInterface COM pointer as an int. Any exception
        /// is converted to its HRESULT, which is returned in the same int instead.
        /// </summary>
        public static int ManagedMethodCalledFromExtension(string args)
        {
            int hr = 0;
            try
            {
                IntPtr pUnknown = Marshal.GetComInterfaceForObject(
                    new C_GISUtils(),
                    typeof(IMyInterface));
        
        
                hr = pUnknown.ToInt32(); // pUnknown is actually a pointer
        
            }
            catch (Exception ex)
            {
                hr = Marshal.GetHRForException(ex);
            }
        
            return hr;
        }

        /// <summary>
        /// Concatenates its inputs with no geometry involved; for example ("abc", 5) gives "abc5".
        /// </summary>
        public string GetAStringFromParameters(string strParam, int intParam)
        {
            return strParam + intParam.ToString();
        }

        /// <summary>
        /// Writes the result beside the input file and returns "ok", or the "ERROR:..." message when
        /// the operation fails.
        /// </summary>
        public string DifferenceIntOp(string fileName, double resolution)
        {
            // toFile is true, so the contour text or ERROR text goes into the .result file. The
            // caller gets only "ok" or the ERROR message.
            _PerformOperation(fileName, GISOperation.difference, resolution, true, out string fileResult);
            return fileResult.StartsWith("ERROR:") ? fileResult : "ok";
        }

        public string IntersectIntOp(string fileName, double resolution)
        {
            // Same as DifferenceIntOp but for the intersection: the result is written to the
            // .result file and only the status is returned.
            _PerformOperation(fileName, GISOperation.intersect, resolution, true, out string fileResult);
            return fileResult.StartsWith("ERROR:") ? fileResult : "ok";
        }

        public string UnionIntOp(string fileName, double resolution)
        {
            // Same as DifferenceIntOp but for the union: the result is written to the .result file
            // and only the status is returned.
            _PerformOperation(fileName, GISOperation.union, resolution, true, out string fileResult);
            return fileResult.StartsWith("ERROR:") ? fileResult : "ok";
        }

        public string DifferenceIntOp2(string fileName, double resolution)
        {
            // Reads the file but writes no result file. The computed contour text, or the ERROR
            // message, is returned directly.
            Difference(fileName, resolution, out string fileResult);
            return fileResult;
        }

        public string IntersectIntOp2(string fileName, double resolution)
        {
            Intersect(fileName, resolution, out string fileResult);
            return fileResult;
        }

        public string UnionIntOp2(string fileName, double resolution)
        {
            Union(fileName, resolution, out string fileResult);
            return fileResult;
        }


        public string DifferenceIntOp3(string fileName, double resolution)
        {
            // The argument is treated as contour text rather than a path, so nothing is read from
            // or written to disk.
            _Difference(fileName, resolution, out string fileResult);
            return fileResult;
        }

        public string IntersectIntOp3(string fileName, double resolution)
        {
            _Intersect(fileName, resolution, out string fileResult);
            return fileResult;
        }

        public string UnionIntOp3(string fileName, double resolution)
        {
            _Union(fileName, resolution, out string fileResult);
            return fileResult;
        }



        public static void Intersect(string file, double resolution)
        {
            // The overloads without fileResult write the result file; the overloads with
            // fileResult return the text and write nothing.
            _PerformOperation(file, GISOperation.intersect, resolution, true, out _);
        }

        public static void Difference(string file, double resolution)
        {
            _PerformOperation(file, GISOperation.difference, resolution, true, out _);
        }

        public static void Union(string file, double resolution)
        {
            _PerformOperation(file, GISOperation.union, resolution, true, out _);
        }

        public static void Intersect(string file, double resolution, out string fileResult)
        {
            _PerformOperation(file, GISOperation.intersect, resolution, false, out fileResult);
        }

        public static void Difference(string file, double resolution, out string fileResult)
        {
            _PerformOperation(file, GISOperation.difference, resolution, false, out fileResult);
        }

        public static void Union(string file, double resolution, out string fileResult)
        {
            _PerformOperation(file, GISOperation.union, resolution, false, out fileResult);
        }


        public static void _Intersect(string content, double resolution, out string fileResult)
        {
            // "In memory" is passed as the path, so GetDirectoryName yields an empty directory and
            // the derived result path is just "In memory.result". With toFile false, that path is
            // never written, and the name only reaches the parser.
            string fileFake = "In memory";
            _PerformOperation(content, fileFake, GISOperation.intersect, resolution, false, out fileResult);
        }

        public static void _Difference(string content, double resolution, out string fileResult)
        {
            string fileFake = "In memory";
            _PerformOperation(content, fileFake, GISOperation.difference, resolution, false, out fileResult);
        }

        public static void _Union(string content, double resolution, out string fileResult)
        {
            string fileFake = "In memory";
            _PerformOperation(content, fileFake, GISOperation.union, resolution, false, out fileResult);
        }


        


        /// <summary>
        /// Reads the whole file with Encoding.Default, then delegates. A read failure, or an
        /// exception escaping the next overload (such as a failed write of the result file), is
        /// collected as its message plus any inner message and returned as ERROR text.
        /// </summary>
        private static void _PerformOperation(string filePath, GISOperation op, double resolution, bool toFile, out string fileResult)
        {
            fileResult = "";

            // Set before the read, so the field is already updated even when reading throws.
            resultFile = System.IO.Path.GetFileName(filePath);

            StringBuilder errorMessage = new StringBuilder();
            try
            {
                string content = System.IO.File.ReadAllText(filePath, Encoding.Default);
                _PerformOperation(content, filePath, op, resolution, toFile, out fileResult);
            }
            catch (Exception ex)
            {
                errorMessage.AppendLine("Exception: ");
                errorMessage.AppendLine(ex.Message);
                if (ex.InnerException != null)
                {
                    errorMessage.AppendLine("Inner exception:");
                    errorMessage.AppendLine(ex.InnerException.Message);
                }
            }
            // Only the catch fills errorMessage, so a non-empty builder means fileResult must be
            // replaced with the ERROR text.
            if (errorMessage.Length > 0)
            {
                Error(errorMessage.ToString(), out fileResult);
                return;
            }
        }

        private static void _PerformOperation(string content, string filePath, GISOperation op, double resolution, bool toFile, out string fileResult)
        {
            fileResult = "";

            string directory = System.IO.Path.GetDirectoryName(filePath);
            resultFile = System.IO.Path.GetFileName(filePath);

            // Builds the result name beside the input, splitting on the last dot only. For
            // example, "zones.txt" gives "zones.result.txt", "zones" gives "zones.result", and
            // "a.b.kml" gives "a.b.result.kml".
            int point = resultFile.LastIndexOf('.');
            if (point < 0)
            {
                resultFile = resultFile + ".result";
            }
            else
            { 
                string extension = resultFile.Substring(point + 1);

                resultFile = resultFile.Substring(0, point);

                resultFile += ".result.";
                resultFile += extension;
            }

            resultFile = System.IO.Path.Combine(directory, resultFile);

            // The result is computed before the write. So with toFile true, even an ERROR string
            // produced by the computation ends up in the result file.
            _PerformOperation(content, filePath, op, resolution, out fileResult);

            if (toFile)
            {
                // Uses Encoding.Default, the same encoding used to read the input.
                System.IO.File.WriteAllText(resultFile, fileResult, Encoding.Default);
            }
        }

        /// <summary>
        /// Parses the text and requires exactly two contours. It orients every part clockwise,
        /// converts the contours into one or more pairs of wide contours, and applies the operation
        /// to each pair. It then merges the per-pair results, passes the final contour through
        /// DecreaseResolution and formats it with ToString. Any exception inside is caught and
        /// returned as ERROR text with its stack trace.
        /// </summary>
        private static void _PerformOperation(string content, string file, GISOperation op, double resolution, out string fileResult)
        {
            fileResult = "";

            string fileName = System.IO.Path.GetFileName(file);
            StringBuilder errorMessage = new StringBuilder();

            try
            {
                // The parser reports problems by appending to errorMessage rather than by
                // throwing, so the builder is checked right after the call.
                System.Collections.Generic.List <GeoContourWithBearing> listGeo = brivodex.br.utils.GISUtils.ParseGeoContourFileWithBearing(content, fileName, errorMessage, false);

                if (errorMessage.Length > 0)
                {
                    Error(errorMessage.ToString(), out fileResult);
                    return;
                }

                // All three operations need exactly two contours. For example, a file with three
                // contours yields "ERROR:Input file does not contain exactly 2 contours…" before
                // any geometry runs.
                switch (op)
                {
                    case GISOperation.intersect:
                        if (listGeo == null || listGeo.Count != 2)
                        {
                            Error("Input file does not contain exactly 2 contours to intersect", out fileResult);
                            return;
                        }
                        break;
                    case GISOperation.difference:
                        if (listGeo == null || listGeo.Count != 2)
                        {
                            Error("Input file does not contain exactly 2 contours for the difference", out fileResult);
                            return;
                        }
                        break;
                    case GISOperation.union:
                        if (listGeo == null || listGeo.Count != 2)
                        {
                            Error("Input file does not contain exactly 2 contours for the union", out fileResult);
                            return;
                        }
                        break;
                    default:
                        Error("Not implemented", out fileResult);
                        return;
                }

                // Any part that IsClockwise rejects is reversed, so every part runs clockwise
                // before the geometry routines are called.
                foreach (GeoContourWithBearing listGe in listGeo)
                {
                    foreach (GeoContourPartWithBearing geoContourPartWithBearing in listGe.Parts)
                    {
                        if (!GISUtils.IsClockwise(geoContourPartWithBearing.Points, false))
                        {
                            geoContourPartWithBearing.Reverse();
                        }
                    }
                }

                // IncreaseResolution here, with the caller's resolution, and DecreaseResolution on
                // each final contour bracket the whole computation.
                listGeo = GISUtils.IncreaseResolution(listGeo, resolution).ToList();

                System.Collections.Generic.List<System.Collections.Generic.List<WideGeoContourWithBearing>> listOfListWide = GISUtils.ConvertToWidesAndAddAnotherPairOfContoursWithOneShiftedBy360IfWrappingAroundTheGlobe(listGeo, false);

                // firstHalf and wideIntersectFirstHalf record the extent overlap of the first pair
                // that has one. A later pair whose overlap overlaps that recorded extent raises an
                // exception.
                bool firstHalf = true;
                WideGeoExtent wideIntersectFirstHalf = null;

                List<WideGeoContourSansBearing> listResultContourOnlyForDifference = new System.Collections.Generic.List<WideGeoContourSansBearing>();
                List<GeoContourWithBearing> listResultContourOnlyForIntersectAndUnion = new System.Collections.Generic.List<GeoContourWithBearing>();
                Double lowestArea = 0;
                bool differenceEmpty = false;

                // Each entry is one pair: index 0 comes from the first input contour and index 1
                // from the second. The switch below runs once per pair.
                foreach (System.Collections.Generic.List<WideGeoContourWithBearing> listWide in listOfListWide)
                {
                    WideGeoExtent w1Wide = listWide[0].WideExtent;
                    WideGeoExtent w2Wide = listWide[1].WideExtent;

                    WideGeoExtent wideIntersect = null;

                    // A null result means the pair's bounding extents do not meet, and each
                    // operation's branch below depends on this.
                    wideIntersect = w1Wide.Intersect(w2Wide);

                    if (wideIntersect != null)
                    {
                        if (firstHalf)
                        {
                            wideIntersectFirstHalf = new WideGeoExtent(wideIntersect.xMin, wideIntersect.yMin, wideIntersect.xMax, wideIntersect.yMax);
                            firstHalf = false;
                        }
                        else if (wideIntersect.Overlaps(wideIntersectFirstHalf))
                        {
                            throw new ApplicationException("both contours seem to wrap around the globe - cannot handle this yet");
                        }
                    }


                    switch (op)
                    {
                        case GISOperation.intersect:
                            // A pair whose extents miss each other contributes nothing, and an
                            // intersection that comes back empty is dropped too.
                            if (wideIntersect != null)
                            {
                                WideGeoContourSansBearing w1 = new WideGeoContourSansBearing(listWide[0]);
                                WideGeoContourSansBearing w2 = new WideGeoContourSansBearing(listWide[1]);
                                WideGeoContourSansBearing intersection = Intersect(w1, w2);

                                if (intersection != null && !intersection.IsEmpty)
                                {
                                    listResultContourOnlyForIntersectAndUnion.Add(new GeoContourWithBearing(intersection));
                                }
                            }
                        
                            break;
                        case GISOperation.difference:
                            // With disjoint extents, the first contour is kept unchanged as the
                            // difference. It is added only while the list is still empty, so
                            // several disjoint pairs add it once.
                            if (wideIntersect == null)
                            {
                                if (listResultContourOnlyForDifference.Count == 0)
                                {
                                    listResultContourOnlyForDifference.Add(new WideGeoContourSansBearing(listWide[0]));
                                }
                            }
                            else
                            {
                                WideGeoContourSansBearing w1 = new WideGeoContourSansBearing(listWide[0]);
                                WideGeoContourSansBearing w2 = new WideGeoContourSansBearing(listWide[1]);
                                ProjectedContour pro1 = new ProjectedContour(w1);
                                ProjectedContour pro2 = new ProjectedContour(w2);
                                // The second contour (B) is subtracted from the first (A), and
                                // both are projected before the call.
                                ProjectedContour difference = GISUtilsTatukExternal.DifferenceBfromA(pro1, pro2);

                                if (difference != null && !difference.IsEmpty)
                                {
                                    listResultContourOnlyForDifference.Add(new WideGeoContourSansBearing(difference));
                                }
                                else
                                {
                                    // An empty difference in any one pair makes the final result
                                    // empty, whatever the other pairs produced.
                                    differenceEmpty = true;
                                }
                            }
                            
                            break;

                        case GISOperation.union:
                            {
                            // The union is computed for every pair, overlapping or not, and the
                            // result with the smallest area is kept at index 0. While lowestArea
                            // is still 0, the union is appended. For example, areas 50 then 30
                            // leave the second union, while 50 then 70 keep the first.
                            WideGeoContourSansBearing w1 = new WideGeoContourSansBearing(listWide[0]);
                            WideGeoContourSansBearing w2 = new WideGeoContourSansBearing(listWide[1]);
                            WideGeoContourSansBearing union = Union(w1, w2);
                            if (lowestArea == 0)
                            {
                                lowestArea = GISUtils.GetArea(union);
                                listResultContourOnlyForIntersectAndUnion.Add(new GeoContourWithBearing(union));
                            }
                            else if (GISUtils.GetArea(union) < lowestArea)
                            {
                                listResultContourOnlyForIntersectAndUnion[0] = new GeoContourWithBearing(union);
                            }
                            }
                            break;
                        default:
                            Error("Not implemented", out fileResult);
                            return;
                    }
                }

                switch (op)
                {
                    case GISOperation.intersect:
                        // More than two intersection pieces is an error. Two pieces are joined by
                        // appending the second's parts to the first, so pieces with 1 and 2 parts
                        // give one contour of 3 parts. No pieces at all gives "nb_points=0".
                        if (listResultContourOnlyForIntersectAndUnion.Count > 2)
                        {
                            throw new ApplicationException("unexpected number of results");
                        }
                        else if (listResultContourOnlyForIntersectAndUnion.Count == 2)
                        {
                            GeoContourWithBearing contourFinal = listResultContourOnlyForIntersectAndUnion[0];
                            contourFinal.Parts.AddRange(listResultContourOnlyForIntersectAndUnion[1].Parts);
                            contourFinal = GISUtils.DecreaseResolution(contourFinal);
                            fileResult = contourFinal.ToString();
                        }
                        else if (listResultContourOnlyForIntersectAndUnion.Count == 1)
                        {
                            GeoContourWithBearing contourFinal = listResultContourOnlyForIntersectAndUnion[0];
                            contourFinal = GISUtils.DecreaseResolution(contourFinal);
                            fileResult = contourFinal.ToString();
                        }
                        else
                        {
                            fileResult = "nb_points=0";
                        }

                        break;

                    case GISOperation.difference:
                        // differenceEmpty takes precedence over any pieces already collected and
                        // yields an empty contour's text.
                        if (differenceEmpty || listResultContourOnlyForDifference.Count == 0)
                        {
                            fileResult = new GeoContourWithBearing().ToString(); // return empty contour - no difference between contours
                        }
                        else if (listResultContourOnlyForDifference.Count == 1)
                        {
                            GeoContourWithBearing contourFinal = new GeoContourWithBearing(listResultContourOnlyForDifference[0]);
                            contourFinal = GISUtils.DecreaseResolution(contourFinal);
                            fileResult = contourFinal.ToString();
                        }
                        else if (listResultContourOnlyForDifference.Count == 2)
                        {
                            // the difference between two contours wrapping around the globe is the intersection

                            if (!listResultContourOnlyForDifference[0].WideExtent.Overlaps(listResultContourOnlyForDifference[1].WideExtent))
                            {
                                // to compute the intersection they need to be in the same 180deg to 540 deg sections

                                double xMid1 = (listResultContourOnlyForDifference[0].WideExtent.xMax + listResultContourOnlyForDifference[0].WideExtent.xMin) / 2;
                                double xMid2 = (listResultContourOnlyForDifference[1].WideExtent.xMax + listResultContourOnlyForDifference[1].WideExtent.xMin) / 2;

                                // The piece whose extent centre lies further from 0° is shifted
                                // 360° toward the other. For example, centres 400 and 50 shift the
                                // first piece by -360, moving its centre to 40.
                                if (Math.Abs(xMid1) > Math.Abs(xMid2))
                                {
                                    if (xMid1 > 0)
                                    {
                                        listResultContourOnlyForDifference[0] = WideGeoContourSansBearing.Shift(listResultContourOnlyForDifference[0], -360);
                                    }
                                    else
                                    {
                                        listResultContourOnlyForDifference[0] = WideGeoContourSansBearing.Shift(listResultContourOnlyForDifference[0], 360);
                                    }
                                }
                                else if (Math.Abs(xMid1) < Math.Abs(xMid2))
                                {
                                    if (xMid2 > 0)
                                    {
                                        listResultContourOnlyForDifference[1] = WideGeoContourSansBearing.Shift(listResultContourOnlyForDifference[1], -360);
                                    }
                                    else
                                    {
                                        listResultContourOnlyForDifference[1] = WideGeoContourSansBearing.Shift(listResultContourOnlyForDifference[1], 360);
                                    }
                                }
                                else
                                {
                                    // Equal absolute centres leave no side to shift, so this case
                                    // is reported as an exception.
                                    throw new ApplicationException("logic error");
                                }
                            }

                            // An empty or null intersection here is treated as an exception rather
                            // than as an empty result.
                            WideGeoContourSansBearing intersection = Intersect(listResultContourOnlyForDifference[0], listResultContourOnlyForDifference[1]);

                            if (intersection == null || intersection.IsEmpty)
                            {
                                throw new ApplicationException("there must be an intersection");
                            }
                            GeoContourWithBearing contourFinal = new GeoContourWithBearing(intersection);
                            contourFinal = GISUtils.DecreaseResolution(contourFinal);
                            fileResult = contourFinal.ToString();
                        }
                        else
                        {
                            throw new ApplicationException("unexpected condition");
                        }

                        break;

                    case GISOperation.union:
                        // Union holds at most one entry, because a smaller area replaces index 0
                        // instead of being added.
                        if (listResultContourOnlyForIntersectAndUnion.Count > 1)
                        {
                            throw new ApplicationException("unexpected number of results");
                        }
                        else if (listResultContourOnlyForIntersectAndUnion.Count == 1)
                        {
                            GeoContourWithBearing contourFinal = listResultContourOnlyForIntersectAndUnion[0];
                            contourFinal = GISUtils.DecreaseResolution(contourFinal);
                            fileResult = contourFinal.ToString();
                        }
                        else
                        {
                            throw new ApplicationException("unexpected condition");
                        }

                        break;

                    default:
                        Error("Not implemented", out fileResult);
                        return;
                }
            }
            catch (Exception ex)
            {
                // The message carries the stack trace, unlike the file-reading overload, which
                // reports only the message and inner message.
                Error(ex.Message + Environment.NewLine + ex.StackTrace, out fileResult);
            }
        }

        /// <summary>
        /// Projects both wide contours, intersects them with GISUtilsTatukExternal and wraps the
        /// projected result back into a wide contour. Callers test the result for null and IsEmpty.
        /// </summary>
        private static WideGeoContourSansBearing Intersect(WideGeoContourSansBearing wide1, WideGeoContourSansBearing wide2)
        {

            ProjectedContour pro1 = new ProjectedContour(wide1);
            ProjectedContour pro2 = new ProjectedContour(wide2);

            return new WideGeoContourSansBearing(GISUtilsTatukExternal.Intersect(pro1, pro2));
        }

        /// <summary>
        /// Same projection round trip as Intersect, but with GISUtilsTatukExternal.Union. Callers
        /// compare results by GISUtils.GetArea.
        /// </summary>
        private static WideGeoContourSansBearing Union(WideGeoContourSansBearing wide1, WideGeoContourSansBearing wide2)
        {

            ProjectedContour pro1 = new ProjectedContour(wide1);
            ProjectedContour pro2 = new ProjectedContour(wide2);

            return new WideGeoContourSansBearing(GISUtilsTatukExternal.Union(pro1, pro2));
        }

        /// <summary>
        /// Every failure path goes through here, so the "ERROR:" prefix that the IntOp methods test
        /// for is set in one place.
        /// </summary>
        private static void Error(string msg, out string fileResult)
        {
            fileResult = "ERROR:" + msg;
        }
    }
}
