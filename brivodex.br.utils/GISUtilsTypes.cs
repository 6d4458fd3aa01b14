using System.Runtime.ExceptionServices;


namespace brivodex.br.utils
{
  /// <summary>
  /// Distance plus bearings in both directions; on a sphere bearingBA is generally not bearingAB
  /// plus 180.
  /// </summary>
  public struct DistanceAndBearing {
    public double dist;
    public double bearingAB;
    public double bearingBA;
  }

  public enum GISOperation {
    Undefined = 0,
    IntersectMultiPolygons = 1,
    DifferenceBfromA = 2,
    Union = 3,
    intersect = IntersectMultiPolygons, intersection = IntersectMultiPolygons, difference = DifferenceBfromA, union = Union, // names used by GISUtilsDll and brivodex.br.utils.Tatuk
  }

  /// <summary>
  /// Out/In tell whether a segment leaves or enters the longitude band; Touch marks a segment that
  /// only meets the boundary.
  /// </summary>
  internal enum LongitudeCrossingType {
    None = 0,

    EastwardCrossingOut = 1,
    EastwardCrossingIn = 2,

    WestwardCrossingOut = 3,
    WestwardCrossingIn = 4,

    // for tangent lines
    EastTouch = 5,
    WestTouch = 6
  }

  /// <summary>
  /// The Arriving and Departing values mark segments that end or start on the date line rather than
  /// crossing it.
  /// </summary>
  internal enum DateLineCrossingType {
    None = 0,

    EastwardCrossing = 1,
    WestwardCrossing = 2,

    ArrivingFromEastward = 3,
    ArrivingFromWestward = 4,

    DepartingEastward = 5,
    DepartingWestward = 6
  }

  internal enum DateLineFullCrossingType {
    None = 0,

    EastwardCrossing = 1,
    WestwardCrossing = 2
  }

  internal enum LatitudeCrossingType {
    None = 0,

    SouthwardCrossingOut = 1,
    SouthwardCrossingIn = 2,

    NorthwardCrossingOut = 3,
    NorthwardCrossingIn = 4,

    // for tangent lines
    SouthTouch = 5,
    NorthTouch = 6
  }

  /// <summary>
  /// Records whether a point came from the source data or was added by densifying or truncating a
  /// contour.
  /// </summary>
  public enum PointOrigin {
    Unknown = 0,
    FromIncresedResolutionGreatCircle = 1,
    FromIncreasedResolutionLatitude = 2,
    FromTruncatingByLongitude = 3,
    FromTruncatingByLatitude = 4,
    FromTatuk = 5,
    FromSource = 6,
    // brivodex.br.utils.Tatuk's names: unknown; both = a vertex the overlay made; intersection = a source vertex, so it keeps the parts DecreaseResolution can rebuild
    unknown = Unknown, both = FromTatuk, intersection = FromSource
  }

} 
