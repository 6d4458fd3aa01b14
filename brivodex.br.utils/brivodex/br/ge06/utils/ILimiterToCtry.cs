/*
 * Declares operations that clip contours to a country named by a string, fetch that country's
 * outlines, buffer contours by an integer amount and build a union contour. They take BaseContour
 * or nested GeoPoint lists.
 */
using System.Collections.Generic;

using brivodex.br.utils;

namespace brivodex.br.ge06.utils {
  public interface ILimiterToCtry {
    List<BaseContour> LimitToCtry(BaseContour bc, string ctry);
    List<List<GeoPoint>> LimitToCtry(List<List<GeoPoint>> unlimited, string ctry);
    List<List<GeoPoint>> LimitToCtryForCoastStations(List<List<GeoPoint>> unlimited, string ctry);
    List<List<GeoPoint>> GetCtryPoints(string ctry);
    List<List<GeoPoint>> MakeBuffer(List<List<GeoPoint>> contours, int m);
    List<List<GeoPoint>> GetUnion1000KmContourForSFN(List<List<GeoPoint>> contours);
  }
}
