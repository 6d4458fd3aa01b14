/*
 * Represents a point in wide longitude where X may leave the range -180..180. It must carry a
 * known origin, and it can be wrapped back into a normal geo point or shifted.
 */
using System;

namespace brivodex.br.utils
{
	using System;


	public class WideGeoPointSansBearing : ProjectedPoint
	{
        /// <summary>
        /// Throws when the origin is Unknown, which is also the default value, so every caller has
        /// to pass an origin.
        /// </summary>
        public WideGeoPointSansBearing(double _x, double _y, PointOrigin _origin = PointOrigin.Unknown)
			: base(_x, _y, _origin)
		{
            if (_origin == PointOrigin.Unknown)
                throw new ApplicationException();
		}

		/// <summary>
		/// Wraps X by a single 360: X -190 gives 170, and X 200 gives -160. A value more than one
		/// extra turn out stays outside the range.
		/// </summary>
		public GeoPoint ToGeoPoint()
		{
			if (X >= -180.0 && X < 180.0)
                return GeoPoint.FromDegrees(X, Y);
			if (X < -180)
				return GeoPoint.FromDegrees(X + 360.0, Y);
			return GeoPoint.FromDegrees(X - 360.0, Y);
		}


		public static WideGeoPointSansBearing Shift(WideGeoPointSansBearing p, double shiftDeg)
		{
			return new WideGeoPointSansBearing(p.X + shiftDeg, p.Y, p.origin);
		}
	}
}
