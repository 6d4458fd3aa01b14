/*
 * Immutable planar point with X, Y and a PointOrigin tag; each Shift overload returns a new
 * translated point and carries the tag over, leaving the given point unchanged.
 */
namespace brivodex.br.utils {
  public class ProjectedPoint  {
    public readonly double X; // Aqui o X está sendo armazenado como longitude efetiva. [ - a - b] + [a + b] 
    public readonly double Y;
    public readonly PointOrigin origin;
    public ProjectedPoint(double _X, double _Y, PointOrigin _origin = PointOrigin.Unknown) {
      X = _X;
      Y = _Y;
      origin = _origin;
    }
    /// <summary>
    /// Moves only X; for example, X 179 shifted by 2 gives 181.
    /// </summary>
    public static ProjectedPoint Shift(ProjectedPoint p, double xShiftDeg) {
      return new ProjectedPoint(p.X + xShiftDeg, + p.Y, p.origin);
    }

    public static ProjectedPoint Shift(ProjectedPoint p, double xShiftDeg, double yShiftDeg) {
      return new ProjectedPoint(p.X + xShiftDeg, p.Y + yShiftDeg, p.origin);
    }
  }
} 
