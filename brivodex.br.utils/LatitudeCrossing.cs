/*
 * Holds one crossing: its kind, taken from LatitudeCrossingType, and the longitude at which it
 * occurs.
 */
using System;

namespace brivodex.br.utils
{
    class LatitudeCrossing
    {
        internal LatitudeCrossingType CrossingType { get; set; }
        internal Double Longitude { get; set; }

        internal LatitudeCrossing(LatitudeCrossingType _CrossingType, Double _Longitude)
        {
            CrossingType = _CrossingType;
            Longitude = _Longitude;
        }
    }
}
