/*
 * Base for collectors that gather cutout point runs beside a contour. AddCutoutIfFits accepts or
 * rejects each cutout, then StitchIt joins everything into one list.
 */
using System.Collections.Generic;

namespace brivodex.br.utils
{
    abstract class PointsListsForStitching
    {
        protected double m_top;
        internal double Top
        {
            get
            {
                return m_top;
            }
        }
        /// <summary>
        /// In the subclasses, true makes comparisons use Y values and false makes them use X
        /// values.
        /// </summary>
        protected bool m_isLongitude;

        internal PointsListsForStitching(double top, bool isLongitude)
        {
            m_top = top;
            m_isLongitude = isLongitude;
        }

        internal abstract bool AddCutoutIfFits(List<WideGeoPointSansBearing> cutout, bool isAtEastOrSouth);

        internal abstract List<WideGeoPointSansBearing> StitchIt();
    }
}
