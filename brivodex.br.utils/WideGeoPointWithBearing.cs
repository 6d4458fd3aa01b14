/*
 * A wide point that adds a bearing, normalized into [0,360), to its base.
 */
namespace brivodex.br.utils
{
    using System;

    public  class WideGeoPointWithBearing: WideGeoPointSansBearing
    {
        protected readonly double bearingInDegrees;

        public double BearingInDegrees
        {
            get { return bearingInDegrees; }
        }

        /// <summary>
        /// One 360 is added to a negative bearing, so -10 becomes 350 while -370 throws. The origin
        /// defaults to PointOrigin.Unknown.
        /// </summary>
        public WideGeoPointWithBearing(double _x, double _y, double _bearing, PointOrigin _origin = PointOrigin.Unknown) : base(_x, _y, _origin)
        {
            if (_bearing < 0.0)
                _bearing += 360.0;

            if (_bearing < 0.0 || _bearing >= 360.0)
                throw new ArgumentException("invalid bearing");

            bearingInDegrees = _bearing;
        }

        /// <summary>
        /// Moves X by shiftDeg with no wrapping, keeping Y, bearing and origin.
        /// </summary>
        public static WideGeoPointWithBearing Shift(WideGeoPointWithBearing p, double shiftDeg)
        {
            return new WideGeoPointWithBearing(p.X + shiftDeg, p.Y, p.bearingInDegrees, p.origin);
        }


    }
}
