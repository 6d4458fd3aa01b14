/*
 * Joins contour point runs and the cutout runs lying beside them into one closed list of points.
 * The straddle variant holds an e_or_s-ward run and a w_or_n-ward run, with a separate cutout list
 * for each side. The side variant holds one contour run and a cutout list for one side fixed at
 * construction. Callers add cutouts through AddCutoutIfFits, which files each one under the
 * coordinate of its first point, and then call StitchIt. StitchIt chains the runs and the sorted
 * cutouts, dropping points that repeat at the joints. The coordinate compared is Y when
 * m_isLongitude is true and X otherwise.
 */
using System;
using System.Collections.Generic;

namespace brivodex.br.utils
{
    class PointsListsForStitchingWithStraddle : PointsListsForStitching
    {
        List<WideGeoPointSansBearing> m_e_or_s_wardStraddle;
        List<WideGeoPointSansBearing> m_w_or_n_wardStraddle;

        /// <summary>
        /// E_or_S cutouts sort by descending key and W_or_N cutouts by ascending key. StitchIt
        /// therefore appends the first set from the highest key to the lowest and the second from
        /// the lowest to the highest.
        /// </summary>
        internal SortedList<double, List<WideGeoPointSansBearing>> CutoutsAtE_or_S = new SortedList<double, List<WideGeoPointSansBearing>>(new ReverseDoubleComparer());
        internal SortedList<double, List<WideGeoPointSansBearing>> CutoutsAtW_or_N = new SortedList<double, List<WideGeoPointSansBearing>>();

        internal PointsListsForStitchingWithStraddle(double top, 
             List<WideGeoPointSansBearing> e_or_s_wardStraddle,
             List<WideGeoPointSansBearing> w_or_n_wardStraddle, bool isLongitude) : base (top, isLongitude)
        {
            Init(e_or_s_wardStraddle, w_or_n_wardStraddle);
        }

        /// <summary>
        /// Throws unless the last point of the e_or_s-ward run is no lower than the first point of
        /// the w_or_n-ward run on the compared axis. Both lists must be non-empty, because their
        /// ends are indexed.
        /// </summary>
        private void Init(
            List<WideGeoPointSansBearing> e_or_s_wardStraddle,
            List<WideGeoPointSansBearing> w_or_n_wardStraddle)
        {
            if (m_isLongitude)
            {
                if (e_or_s_wardStraddle[e_or_s_wardStraddle.Count - 1].Y < w_or_n_wardStraddle[0].Y)
                    throw new ApplicationException("imposs. - the westward is higher than the eastward");
            }
            else
            {
                if (e_or_s_wardStraddle[e_or_s_wardStraddle.Count - 1].X < w_or_n_wardStraddle[0].X)
                    throw new ApplicationException("imposs. - the northward is more to the east than the southward");
            }

            m_e_or_s_wardStraddle = e_or_s_wardStraddle;
            m_w_or_n_wardStraddle = w_or_n_wardStraddle;
        }

        /// <summary>
        /// On the E_or_S side, a cutout fits when its first coordinate lies in (w_or_n first,
        /// e_or_s last] and its last lies in [w_or_n first, e_or_s last). On the W_or_N side, its
        /// first must lie in [w_or_n last, e_or_s first) and its last in (w_or_n last, e_or_s
        /// first]. For example, with longitude, e_or_s last Y 10 and w_or_n first Y 2, an E_or_S
        /// cutout from Y 8 to Y 4 fits, but one starting at Y 2 does not.
        /// </summary>
        internal override bool AddCutoutIfFits(List<WideGeoPointSansBearing> cutout, bool isAtEastOrSouth)
        {
            if ((m_isLongitude && 
                ((isAtEastOrSouth && cutout[0].Y <= m_e_or_s_wardStraddle[m_e_or_s_wardStraddle.Count - 1].Y && cutout[0].Y > m_w_or_n_wardStraddle[0].Y
                && cutout[cutout.Count - 1].Y < m_e_or_s_wardStraddle[m_e_or_s_wardStraddle.Count - 1].Y && cutout[cutout.Count - 1].Y >= m_w_or_n_wardStraddle[0].Y)
                ||
                (!isAtEastOrSouth && cutout[0].Y >= m_w_or_n_wardStraddle[m_w_or_n_wardStraddle.Count - 1].Y && cutout[0].Y < m_e_or_s_wardStraddle[0].Y
                && cutout[cutout.Count - 1].Y > m_w_or_n_wardStraddle[m_w_or_n_wardStraddle.Count - 1].Y && cutout[cutout.Count - 1].Y <= m_e_or_s_wardStraddle[0].Y)))
            || (!m_isLongitude && ((isAtEastOrSouth && cutout[0].X <= m_e_or_s_wardStraddle[m_e_or_s_wardStraddle.Count - 1].X && cutout[0].X > m_w_or_n_wardStraddle[0].X
                && cutout[cutout.Count - 1].X < m_e_or_s_wardStraddle[m_e_or_s_wardStraddle.Count - 1].X && cutout[cutout.Count - 1].X >= m_w_or_n_wardStraddle[0].X)
                ||
                (!isAtEastOrSouth && cutout[0].X >= m_w_or_n_wardStraddle[m_w_or_n_wardStraddle.Count - 1].X && cutout[0].X < m_e_or_s_wardStraddle[0].X
                && cutout[cutout.Count - 1].X > m_w_or_n_wardStraddle[m_w_or_n_wardStraddle.Count - 1].X && cutout[cutout.Count - 1].X <= m_e_or_s_wardStraddle[0].X))))
            {
                if (isAtEastOrSouth)
                {
                    // SortedList.Add throws if another cutout on this side already has the same
                    // first coordinate.
                    CutoutsAtE_or_S.Add(m_isLongitude ? cutout[0].Y : cutout[0].X, cutout);
                }
                else
                {
                    CutoutsAtW_or_N.Add(m_isLongitude ? cutout[0].Y : cutout[0].X, cutout);
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Appends the e_or_s run, the E_or_S cutouts by descending key, the w_or_n run, then the
        /// W_or_N cutouts by ascending key. Whenever the next piece begins at the point just
        /// appended, its first point is removed from the stored list itself. The stored cutouts and
        /// the w_or_n run are therefore changed in place by this call.
        /// </summary>
        internal override List<WideGeoPointSansBearing> StitchIt()
        {
            List<WideGeoPointSansBearing> result = new List<WideGeoPointSansBearing>();
            result.AddRange(m_e_or_s_wardStraddle);
            foreach (List<WideGeoPointSansBearing> cutoutAtE_or_S in CutoutsAtE_or_S.Values)
            {
                if ((cutoutAtE_or_S[0].X == result[result.Count - 1].X) && (cutoutAtE_or_S[0].Y == result[result.Count - 1].Y))
                    cutoutAtE_or_S.RemoveAt(0);
                result.AddRange(cutoutAtE_or_S);
            }
            if ((m_w_or_n_wardStraddle[0].X == result[result.Count - 1].X) && (m_w_or_n_wardStraddle[0].Y == result[result.Count - 1].Y))
                m_w_or_n_wardStraddle.RemoveAt(0);
            result.AddRange(m_w_or_n_wardStraddle);
            foreach (List<WideGeoPointSansBearing> cutoutAtW_or_N in CutoutsAtW_or_N.Values)
            {
                if ((cutoutAtW_or_N[0].X == result[result.Count - 1].X) && (cutoutAtW_or_N[0].Y == result[result.Count - 1].Y))
                    cutoutAtW_or_N.RemoveAt(0);
                result.AddRange(cutoutAtW_or_N);
            }
            // If the chain ends at its starting point (compared by exact equality), the closing
            // duplicate is dropped so that each vertex appears once.
            if ((result[0].X == result[result.Count - 1].X) && (result[0].Y == result[result.Count - 1].Y))
                result.RemoveAt(result.Count - 1);
            return result;
        }

    }


    /// <summary>
    /// Keys cutouts by their first coordinate, in descending order for the east-or-south side and
    /// ascending otherwise.
    /// </summary>
    class PointsListsForStitchingAtSide : PointsListsForStitching
    {
        protected List<WideGeoPointSansBearing> m_contour;
        protected SortedList<double, List<WideGeoPointSansBearing>> m_cutouts;
        protected bool m_isAtEastOrSouth;

        internal PointsListsForStitchingAtSide(double top, List<WideGeoPointSansBearing> contour,
            bool isAtEastOrSouth, bool isLongitude) : base (top, isLongitude)
        {
            m_isAtEastOrSouth = isAtEastOrSouth;
            m_contour = contour;
            if (m_isAtEastOrSouth)
                m_cutouts = new SortedList<double, List<WideGeoPointSansBearing>>(new ReverseDoubleComparer());
            else
                m_cutouts = new SortedList<double, List<WideGeoPointSansBearing>>();
        }

        /// <summary>
        /// Throws if asked about the other side. A cutout fits when both of its ends lie between
        /// the contour's first and last coordinates, inclusive. For E_or_S the contour must rise
        /// from first to last, and for W_or_N it must fall. For example, with a contour running
        /// from Y 0 to Y 10, an E_or_S cutout from 7 to 3 fits, but one from 11 to 3 does not.
        /// </summary>
        internal override bool AddCutoutIfFits(List<WideGeoPointSansBearing> cutout, bool isAtEastOrSouth)
        {
            if (isAtEastOrSouth != m_isAtEastOrSouth)
                throw new ApplicationException("logic error");
            {
                if ((m_isLongitude && (
                    (isAtEastOrSouth && cutout[0].Y <= m_contour[m_contour.Count - 1].Y && cutout[0].Y >= m_contour[0].Y && cutout[cutout.Count - 1].Y <= m_contour[m_contour.Count - 1].Y && cutout[cutout.Count - 1].Y >= m_contour[0].Y)
                    ||
                    (!isAtEastOrSouth && cutout[0].Y >= m_contour[m_contour.Count - 1].Y && cutout[0].Y <= m_contour[0].Y && cutout[cutout.Count - 1].Y >= m_contour[m_contour.Count - 1].Y && cutout[cutout.Count - 1].Y <= m_contour[0].Y))
                    ) || (!m_isLongitude && (
                    (isAtEastOrSouth && cutout[0].X <= m_contour[m_contour.Count - 1].X && cutout[0].X >= m_contour[0].X && cutout[cutout.Count - 1].X <= m_contour[m_contour.Count - 1].X && cutout[cutout.Count - 1].X >= m_contour[0].X)
                    ||
                    (!isAtEastOrSouth && cutout[0].X >= m_contour[m_contour.Count - 1].X && cutout[0].X <= m_contour[0].X && cutout[cutout.Count - 1].X >= m_contour[m_contour.Count - 1].X && cutout[cutout.Count - 1].X <= m_contour[0].X))))
                {
                    // A second cutout with the same first coordinate makes SortedList.Add throw.
                    m_cutouts.Add(m_isLongitude ? cutout[0].Y : cutout[0].X, cutout);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Appends the contour, then the cutouts in key order, dropping a cutout's first point when
        /// it repeats the last appended point; that point is also removed from the stored cutout.
        /// Finally, the closing duplicate is dropped if the result ends where it starts.
        /// </summary>
        internal override List<WideGeoPointSansBearing> StitchIt()
        {
            List<WideGeoPointSansBearing> result = new List<WideGeoPointSansBearing>();
            result.AddRange(m_contour);
            foreach (List<WideGeoPointSansBearing> cutout in m_cutouts.Values)
            {
                if ((cutout[0].X == result[result.Count - 1].X) && (cutout[0].Y == result[result.Count - 1].Y))
                    cutout.RemoveAt(0);
                result.AddRange(cutout);
            }
            if ((result[0].X == result[result.Count - 1].X) && (result[0].Y == result[result.Count - 1].Y))
                result.RemoveAt(result.Count - 1);
            return result;
        }

    }
}
