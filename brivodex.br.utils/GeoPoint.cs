/*
 * An immutable longitude/latitude point that keeps both a degree form and a radian form of each
 * coordinate. Both are filled once in the protected constructor from whichever unit the factory
 * received. Degrees are multiplied by GISUtils.RAD to get radians, and radians are divided by it
 * to get degrees. A stored flag records the input unit and decides how IsIdentical compares.
 * GeoPointWithBearing extends this class with a bearing and an origin.
 */
namespace brivodex.br.utils
{
    using System;

    public class GeoPoint
    {
        /// <summary>
        /// Both unit forms are stored so readers never convert. The form that was not supplied is
        /// derived and can carry rounding.
        /// </summary>
        protected readonly double longitudeAsRadians;
        protected readonly double latitudeAsRadians;
        protected readonly double longitudeAsDegrees;
        protected readonly double latitudeAsDegrees;
        /// <summary>
        /// True when the point was built from degrees. IsIdentical compares degree values only when
        /// both points have this set.
        /// </summary>
        protected readonly bool fromDegrees;

        public double LongitudeAsRadians
        {
            get { return longitudeAsRadians; }
        }

        public double LatitudeAsRadians
        {
            get { return latitudeAsRadians; }
        }

        public double LongitudeAsDegrees
        {
            get { return longitudeAsDegrees; }
        }

        public double LatitudeAsDegrees
        {
            get { return latitudeAsDegrees; }
        }

        /// <summary>
        /// Copies just the degree coordinates, dropping bearing and origin, and marks the result as
        /// built from degrees.
        /// </summary>
        public GeoPoint(GeoPointWithBearing p)
            : this(p.LongitudeAsDegrees, p.LatitudeAsDegrees, true)
        { }

        protected GeoPoint(double _longitude, double _latitude, bool _fromDegrees)
        {
            fromDegrees = _fromDegrees;

            if (fromDegrees)
            {
                longitudeAsRadians = _longitude * GISUtils.RAD;
                longitudeAsDegrees = _longitude;
                latitudeAsRadians = _latitude * GISUtils.RAD;
                latitudeAsDegrees = _latitude;
            }
            else
            {
                longitudeAsRadians = _longitude;
                longitudeAsDegrees = _longitude / GISUtils.RAD;
                latitudeAsRadians = _latitude;
                latitudeAsDegrees = _latitude / GISUtils.RAD;
            }
        }

        public static GeoPoint FromDegrees(double _longDeg, double _latDeg)
        {
            return new GeoPoint(_longDeg, _latDeg, true);
        }

        public static GeoPoint FromRadians(double _longRdn, double _latRdn)
        {
            return new GeoPoint(_longRdn, _latRdn, false);
        }

        /// <summary>
        /// The float overloads widen to double before storing. So 0.1f is kept as the float's exact
        /// value, not as 0.1.
        /// </summary>
        public static GeoPoint FromDegrees(float _longDeg, float _latDeg)
        {
            return new GeoPoint(_longDeg, _latDeg, true);
        }

        public static GeoPoint FromRadians(float _longRdn, float _latRdn)
        {
            return new GeoPoint(_longRdn, _latRdn, false);
        }

        /// <summary>
        /// Equality is exact. Degrees are compared when both points came from degrees, and radians
        /// otherwise. So a degree-built point and a radian-built point meet through derived
        /// radians, which can differ by rounding.
        /// </summary>
        public bool IsIdentical(GeoPoint geoPoint)
        {
            var isIdentical = false;
            if (fromDegrees && geoPoint.fromDegrees)
            {
                if (geoPoint.longitudeAsDegrees == longitudeAsDegrees &&
                geoPoint.latitudeAsDegrees == latitudeAsDegrees)
                {
                    isIdentical = true;
                }
            }
            else
            {
                if (geoPoint.longitudeAsRadians == longitudeAsRadians &&
                geoPoint.latitudeAsRadians == latitudeAsRadians)
                {
                    isIdentical = true;
                }
            }

            return isIdentical;
        }
    }
}
