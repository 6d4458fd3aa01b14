/*
 * Holds one crossing: its kind, taken from LongitudeCrossingType, and the latitude at which it
 * occurs.
 */
using System;

namespace brivodex.br.utils
{
    class LongitudeCrossing
    {
        internal LongitudeCrossingType CrossingType { get; set; }
        internal Double Latitude { get; set; }
        internal LongitudeCrossing(LongitudeCrossingType _CrossingType, Double _Latitude)
        {
            CrossingType = _CrossingType;
            Latitude = _Latitude;
        }
    }
}
