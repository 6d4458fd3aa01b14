/*
 * Extends GeoPoint with a bearing in degrees and a PointOrigin. Both are fixed at construction
 * through static factories that mirror GeoPoint's degree, radian and float variants.
 */
namespace brivodex.br.utils
{
    using System;

    public  class GeoPointWithBearing: GeoPoint
    {
        public readonly PointOrigin origin;
        protected readonly double bearingInDegrees;

        public double BearingInDegrees
        {
            get { return bearingInDegrees; }
        }

        protected GeoPointWithBearing(double _longitude, double _latitude, bool _fromDegrees, double _bearingInDegrees, PointOrigin _origin):base(_longitude, _latitude, _fromDegrees)
        {
            // PointOrigin.Unknown is rejected with an ApplicationException, so every instance has
            // a known origin.
            if (_origin == PointOrigin.Unknown)
                throw new ApplicationException("invalid origin");

            origin = _origin;
            // A negative bearing gets one 360 added, so -90 becomes 270, but -400 becomes -40 and
            // is rejected. A value of 360 or more is rejected too, so the stored bearing always
            // lies in [0,360).
            if (_bearingInDegrees < 0.0)
                _bearingInDegrees += 360.0;

            if (_bearingInDegrees < 0.0 || _bearingInDegrees >= 360.0)
                throw new ArgumentException("invalid bearing");

            bearingInDegrees = _bearingInDegrees;

        }

        public static GeoPointWithBearing FromDegrees(double _longDeg, double _latDeg, double _bearingInDegrees, PointOrigin _origin)
        {
            return new GeoPointWithBearing(_longDeg, _latDeg, true, _bearingInDegrees, _origin);
        }

        public static GeoPointWithBearing FromRadians(double _longRdn, double _latRdn, double _bearingInDegrees, PointOrigin _origin)
        {
            return new GeoPointWithBearing(_longRdn, _latRdn, false, _bearingInDegrees, _origin);
        }

        public static GeoPointWithBearing FromDegrees(float _longDeg, float _latDeg, double _bearingInDegrees, PointOrigin _origin)
        {
            return new GeoPointWithBearing(_longDeg, _latDeg, true, _bearingInDegrees, _origin);
        }
        public static GeoPointWithBearing FromRadians(float _longRdn, float _latRdn, double _bearingInDegrees, PointOrigin _origin)
        {
            return new GeoPointWithBearing(_longRdn, _latRdn, false, _bearingInDegrees, _origin);
        }



    }
}
