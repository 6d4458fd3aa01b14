// Stand-in for the notice-type enumerations of the ITU's libraries (ITUAPI.InternalAPI and
// ITU_Circular_Letters, not to be had): only the values ZendaDor compares with its own
// FilingData.NoticeData.typNoticeType, and with the same numbers (0 is a geostationary space station).
namespace ITUAPI
{
    public static class InternalAPI
    {
        public enum typNoticeType { GeoSatellite = 0, NonGeoSatellite = 1 }
    }
}

namespace ITU_Circular_Letters
{
    public static class Reference_Network
    {
        public enum eNoticeTypes { GSO_Space_Station = 0, NGSO_Space_Station = 1 }
    }
}
