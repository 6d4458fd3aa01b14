/*
 * Exposes a native geographic library through static methods, picking at type initialization
 * between an implementation for a DLL in the assembly's own folder and one for the system folder.
 * Most wrappers first call WDBUNIT, which opens a unit once and caches its number in static state.
 * The double-precision calls (the D_ routines) mostly go to the library without that step. The
 * wrappers narrow double coordinates to float for single-precision routines and pad country codes
 * to three characters. They split the packed code buffers the library fills back into
 * three-character fields. Some routines are preceded by a setup call in this class, such as GEOMAP
 * before GEOALC3 or GEOPRMS before GEOPRC3.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.IO;

namespace brivodex.br.sts
{
    public static class IdwmUtil
    {
        /// <summary>
        /// Set once by the static constructor and shared by every method; all native calls go
        /// through it.
        /// </summary>
        private static IIdwmLibrary _instance = null;


        /// <summary>
        /// Looks for the DLL next to the executing assembly and uses the app-folder implementation
        /// when it is present; otherwise it falls back to the system-folder implementation without
        /// checking that any file exists there.
        /// </summary>
        static IdwmUtil()
        {
            var currentFile = Assembly.GetExecutingAssembly().Location;
            var currentPath = Path.GetDirectoryName(currentFile);
            if (System.IO.File.Exists(System.IO.Path.Combine(currentPath, "IDWM32D.DLL")))
            {
                _instance = new IdwmLibraryInAppFolder();
            }
            else
            {
                _instance = new IdwmLibraryInSystem32Folder();
            }
        }

        public static void GetIDWMDate(out int n)
        {
            _instance.IdwmIDWM(out n);
        }


        /// <summary>
        /// Guard flags and unit numbers for the two lazily opened units. lunCCDI starts at 1 and
        /// keeps that value until GEOCCDI has run.
        /// </summary>
        private static bool isWDBUNIT = false;

        private static int lunWDBUNIT = 0;

        private static bool isCCDI = false;

        private static int lunCCDI = 1;

        /// <summary>
        /// Opens the world database unit at most once per process. The flag is set only after the
        /// native call returns, so if that call throws, the next caller tries again.
        /// </summary>
        public static void WDBUNIT()
        {
            if (isWDBUNIT)
            {
                return;
            }
            _instance.IdwmWDBUNIT(out lunWDBUNIT);
            isWDBUNIT = true;
        }

        /// <summary>
        /// Same once-only pattern as WDBUNIT, but for the unit stored in lunCCDI. Only GEOCCD calls
        /// it.
        /// </summary>
        private static void GEOCCDI()
        {
            if (isCCDI)
            {
                return;
            }
            _instance.IdwmGEOCCDI(out lunCCDI);
            isCCDI = true;
        }



        /// <summary>
        /// Opens the database unit, narrows the coordinates to float and returns the integer region
        /// code the library writes back.
        /// </summary>
        static public int GEORGN(double _rlon, double _rlat)
        {
            WDBUNIT();

            float rlon = (float)_rlon;
            float rlat = (float)_rlat;

            int region;

            _instance.IdwmGEORGN(ref rlon, ref rlat, out region);
            return region;

        }

        /// <summary>
        /// The three GEOPLC overloads all end in _GEOPLCX; only GEOPLC2 selects the second native
        /// routine.
        /// </summary>
        static public string GEOPLC(float _rlon, float _rlat)
        {
            return _GEOPLCX(_rlon, _rlat, false);
        }

        static public string GEOPLC(double _rlon, double _rlat)
        {
            return _GEOPLCX((float)_rlon, (float)_rlat, false);
        }

        static public string GEOPLC2(double _rlon, double _rlat)
        {
            return _GEOPLCX((float)_rlon, (float)_rlat, true);
        }

        /// <summary>
        /// Pads the country name with trailing spaces up to three characters, for example "F"
        /// becomes "F  ", and always passes unit 1. It widens the four float corners of the
        /// returned window to double.
        /// </summary>
        static public void GetCountryWindow(string ctryName, out double lonLL, out double latLL, out double lonUR, out double latUR)
        {
            WDBUNIT();

            int lunit = 1;

            while (ctryName.Length < 3)
            {
                ctryName = ctryName + " ";
            }

            StringBuilder country = new StringBuilder(3);
            country.Append(ctryName);
            float _rlonLL, _rlatLL, _rlonUR, _rlatUR;

            _instance.IdwmGEOCWI(ref lunit, country, out _rlonLL, out _rlatLL, out _rlonUR, out _rlatUR);

            lonLL = Convert.ToDouble(_rlonLL);
            latLL = Convert.ToDouble(_rlatLL);
            lonUR = Convert.ToDouble(_rlonUR);
            latUR = Convert.ToDouble(_rlatUR);
        }

        #region _GEOPLCX(float _rlon, float _rlat, bool isGEOPLC2)
        /// <summary>
        /// GEOPLC2 calls do not run WDBUNIT here; the other path does. The returned code is cut to
        /// three characters and trimmed. An empty result becomes a single space. A result shorter
        /// than three characters whose first character lies outside 'A'..'Z' (ASCII 65 to 90) also
        /// becomes a single space. For example, "1" gives " ", while "AB" is kept.
        /// </summary>
        private static string _GEOPLCX(float _rlon, float _rlat, bool isGEOPLC2)
        {
            if (!isGEOPLC2)
            {
                WDBUNIT();
            }

            StringBuilder country = new StringBuilder(3);
            float rlon = _rlon;
            float rlat = _rlat;

            if (isGEOPLC2)
                _instance.IdwmGEOPLC2(ref rlon, ref rlat, country);
            else
                _instance.IdwmGEOPLC(ref rlon, ref rlat, country);

            string ret = country.ToString();

            if (ret.Length > 3)
            {
                ret = ret.Substring(0, 3);
            }
            ret = ret.Trim();
            if (ret == "")
            {
                ret = " ";
            }
            else if (ret.Length < 3)
            {
                if (ret[0] < 65 || ret[0] > 90)
                {
                    ret = " ";
                }
            }
            return ret;
        } 
        #endregion

        #region GEOPDAP 
        /// <summary>
        /// Double-precision pass-through that takes a start point, distance and azimuth and returns
        /// an end point. No unit is opened first.
        /// </summary>
        static public void GEOPDAP(double _rlon1, double _rlat1, double _rdist, double _razim, out double _rlon2, out double _rlat2)
        {
            _instance.IdwmD_GEOPDAP(ref _rlon1, ref _rlat1, ref _rdist, ref _razim, out _rlon2, out _rlat2);
        } 
        #endregion

        #region GEODWD_With_Init 
        /// <summary>
        /// Opens the database unit, then forwards every argument unchanged.
        /// </summary>
        static public void GEODWD_With_Init(
            ref float RLONLL,
            ref float RLATLL,
            ref float RLONUR,
            ref float RLATUR,
            ref float DENS,
            ref int NRCTY,
            string CTYVEK)
        {
            WDBUNIT();
            _instance.IdwmGEODWD(ref RLONLL, ref RLATLL, ref RLONUR, ref RLATUR, ref DENS, ref NRCTY, CTYVEK);
        } 
        #endregion

        #region GEODCW_With_Init 
        /// <summary>
        /// Opens the database unit, then forwards every argument unchanged.
        /// </summary>
        static public void GEODCW_With_Init(
               ref float RLONLL,
               ref float RLATLL,
               ref float RLONUR,
               ref float RLATUR,
               ref float DENS,
               string CTY)
        {
            WDBUNIT();
            _instance.IdwmGEODCW(ref RLONLL, ref RLATLL, ref RLONUR, ref RLATUR, ref DENS, CTY);
        } 
        #endregion

        /// <summary>
        /// Pads the code to three characters and passes 24999 as the limit argument. It reports
        /// success only when the returned distance is below 25000. The out values are filled either
        /// way.
        /// </summary>
        static public bool GEODC9(double _rlon, double _rlat, string _ctry, out double dist, out double azm)
        {
            WDBUNIT();

            float rlon = (float)_rlon;
            
            float rlat = (float)_rlat;
            
            // bcdst is passed by ref, so the library may change it. Its value after the call is
            // not read.
            float bcdst = 24999; float ddst; float azdst;

            string paddedCtry = _ctry;
            while (paddedCtry.Length < 3)
                paddedCtry = paddedCtry + " ";

            _instance.IdwmGEODC9(ref rlon, ref rlat, paddedCtry, ref bcdst, out ddst, out azdst);

            dist = FloatToDouble(ddst); azm = FloatToDouble(azdst);

            return (ddst < 25000);

        }

        /// <summary>
        /// Same flow as GEODC9, except that the value 1000 goes in the range argument to the GEODC1
        /// routine. Success is again judged by the distance being below 25000.
        /// </summary>
        static public bool GEODC_AT_1000_KM(double _rlon, double _rlat, string _ctry, out double dist, out double azm)
        {
            WDBUNIT();

            float rlon = (float)_rlon;

            float rlat = (float)_rlat;

            float rrange = 1000; float ddst; float azdst;

            string paddedCtry = _ctry;
            while (paddedCtry.Length < 3)
                paddedCtry = paddedCtry + " ";

            _instance.IdwmGEODC1(ref rlon, ref rlat, paddedCtry, ref rrange, out ddst, out azdst);

            dist = FloatToDouble(ddst); azm = FloatToDouble(azdst);

            return (ddst < 25000);

        }

        /// <summary>
        /// Requests up to 300 crossings within the range. It splits the returned code buffer into
        /// three-character fields, dropping a trailing partial field. The list is filled only when
        /// ierror is 0. dists and azms always have 300 entries, whatever the crossing count.
        /// </summary>
        static public bool GetGeoAreasWithinRange(double _rlon, double _rlat, double range, out List<string> ctrys, out double[] dists, out double[] azms)
        {
            WDBUNIT();

            float rlon = (float)_rlon;
            float rlat = (float)_rlat;
            float rrange = (float)range;
            int nc = 0;
            string cv = "";
            int maxcros = 300;
            // The capacity of 3 × maxcros matches the three characters per code that the loop
            // below reads back.
            StringBuilder countryCodes = new StringBuilder(maxcros * 3);
            int ierror = 0;
            int ncros;

            float[] dvek = new float[maxcros];
            float[] avek = new float[maxcros];

            _instance.IdwmGEODCM1(
                           ref rlon,
                           ref rlat,
                           ref rrange,
                           ref nc,
                           cv,
                           ref maxcros,
                           out ncros,
                           dvek,
                           avek,
                           countryCodes,
                           out ierror);

            ctrys = new List<string>();
            if (ierror == 0)
            {
                string cvek = countryCodes.ToString();
                for (int i = 0; i < cvek.Length; i += 3)
                {
                    if (cvek.Length >= i + 3)
                    {
                        string tst = cvek.Substring(i, 3);
                        ctrys.Add(tst.Trim());
                    }
                }
            }

            dists = FloatToDouble(dvek); azms = FloatToDouble(avek);
            return (ierror == 0);
        }

        #region GEOLIW_With_Init 
        /// <summary>
        /// Opens the database unit, then forwards every argument unchanged. CRD_ARR is marshalled
        /// in both directions so the library can fill it.
        /// </summary>
        static public void GEOLIW_With_Init(
                                          ref Int32 ITYPE,
                                          [In, Out]
                                          float[] CRD_ARR,
                                          ref Int32 MAX_NUM_CRD,
                                          out Int32 LINE_ID,
                                          out Int32 NUM_CRD,
                                          StringBuilder BCILR,
                                          out bool NOMORE)
        {

            WDBUNIT();

            _instance.IdwmGEOLIW(ref ITYPE, CRD_ARR, ref MAX_NUM_CRD, out LINE_ID, out NUM_CRD, BCILR, out NOMORE);
        } 
        #endregion

        #region GEOCIW_With_Init 
        /// <summary>
        /// Opens the database unit, then forwards every argument unchanged. CRD_ARR is marshalled
        /// in both directions.
        /// </summary>
        static public void GEOCIW_With_Init(
                                        ref Int32 ITYPE,
                                        [In, Out]
                                        float[] CRD_ARR,
                                        ref Int32 MAX_NUM_CRD,
                                        out Int32 NUM_CRD,
                                        StringBuilder ION,
                                        out bool NOMORE)
        {

            WDBUNIT();

            _instance.IdwmGEOCIW(ref ITYPE, CRD_ARR, ref MAX_NUM_CRD, out NUM_CRD, ION, out NOMORE);
        } 
        #endregion

        #region GEOPPDA 
        /// <summary>
        /// Double-precision pass-through that returns the distance and azimuth between two points
        /// without opening a unit. IsInRrcArea calls the same native routine directly.
        /// </summary>
        static public void GEOPPDA(double _rlon1, double _rlat1, double _rlon2, double _rlat2, out double _rdist, out double _razim)
        {
            _instance.IdwmD_GEOPPDA(ref _rlon1, ref _rlat1, ref _rlon2, ref _rlat2, out _rdist, out _razim);
        } 
        #endregion

        #region GEODSTR 
        /// <summary>
        /// Returns only the distance from the native routine. No unit is opened first.
        /// </summary>
        static public double GEODSTR(double _rlon1, double _rlat1, double _rlon2, double _rlat2)
        {
            double _RDIST;
            _instance.IdwmD_GEODSTR(ref _rlon1, ref _rlat1, ref _rlon2, ref _rlat2, out _RDIST);
            return _RDIST;
        } 
        #endregion

        #region GEOAXP_SPHERICAL 
        /// <summary>
        /// Needs at least two points, since the first four slots hold the two end points. With
        /// _MAX_NUM_CRD = 10 the buffer has 20 doubles. The whole buffer is returned, and NUM_CRD
        /// is not passed back, so slots the library did not fill stay 0.
        /// </summary>
        static public double[] GEOAXP_SPHERICAL(double _rlon1, double _rlat1, double _rlon2, double _rlat2, int _MAX_NUM_CRD, double _DIST_MIN)
        {

            if (_MAX_NUM_CRD < 2)
            {
                throw new System.ArgumentException();
            }
            double[] CRD_ARR = new double[_MAX_NUM_CRD * 2];
            CRD_ARR[0] = _rlon1;
            CRD_ARR[1] = _rlat1;
            CRD_ARR[2] = _rlon2;
            CRD_ARR[3] = _rlat2;
            int MAX_NUM_CRD = _MAX_NUM_CRD;
            // IOPT is fixed at 1 for every call.
            int IOPT = 1;
            int NUM_CRD;
            _instance.IdwmD_GEOAXP(ref IOPT, ref _DIST_MIN, ref MAX_NUM_CRD, CRD_ARR, out NUM_CRD);
            return CRD_ARR;

        } 
        #endregion

        /// <summary>
        /// Treats each array as interleaved lon,lat pairs, so the vertex counts are length / 2. It
        /// copies the first ncros pairs out of a 20-pair buffer. If ncros were above 20, the copy
        /// loop would throw IndexOutOfRangeException.
        /// </summary>
        static public double[] GEOC2L(double[] line1, double[] line2)
        {
            int nc1 = line1.Length / 2;
            int nc2 = line2.Length / 2;

            int maxcros = 20;
            double[] rarr = new double[maxcros * 2];
            int ncros;
            int ierror;

            int nunit = 1;
            int noshow = 0;

            _instance.IdwmD_GEOC2L(
                line1,
                ref nc1,
                line2,
                ref nc2,
                ref nunit,
                ref noshow,
                rarr,
                ref maxcros,
                out ncros,
                out ierror
                );

            double[] temp = new double[ncros * 2];
            for (int i = 0; i < ncros * 2; i++)
                temp[i] = rarr[i];
            return temp;
        }

        /// <summary>
        /// Same buffer handling as GEOC2L, but through the GEOC2LTD routine, which also fills
        /// nhtype. Only the coordinates are returned.
        /// </summary>
        static public double[] GEOC2LT(double[] line1, double[] line2)
        {
            int nc1 = line1.Length / 2;
            int nc2 = line2.Length / 2;

            int maxcros = 20;
            double[] rarr = new double[maxcros * 2];
            int ncros, ierror, nhit=0;
            int[] nhtype = new int[maxcros*2];
            int nunit =1; 
            int noshow = 0;

            _instance.IdwmGEOC2LTD(
                line1,
                ref nc1,
                line2,
                ref nc2,
                ref nunit,
                ref noshow,
                rarr,
                ref maxcros,
                out ncros,
                out ierror,
                nhtype);

            double[] temp = new double[ncros * 2];
            for (int i = 0; i < ncros * 2; i++)
                temp[i] = rarr[i];

            return temp;
        }

        /// <summary>
        /// Finds the boundary crossings along a path from the point at the given azimuth and range.
        /// Each segment length becomes a distance paired with a flag, and runs of equal flags are
        /// merged. The code accepts only "+++" or blank codes; any other code throws. A nonzero
        /// ierror also throws.
        /// </summary>
        static public void GEOALC3_NO_CTRY(double rlon, double rlat, double razim, double rrange,
            out double[] dists, out bool[] isLand)
        {

            WDBUNIT();

            float _rlon = (float)rlon;
            float _rlat = (float)rlat;
            float _razim = (float)razim;
            float _rrange = (float)rrange;
            int nq = 1;
            int maxcros = 120;
            int ncros;
            int ierror;

            StringBuilder countryCodes = new StringBuilder(3 * maxcros);

            //CALL GEOALC3 (RLON, RLAT, RRANGE, RAZIM, NQ, MAXCROS, CRD_ARR, DVEK, CVEK, NCROS, IERROR)  
            //MAXCROS   Maximum number of crossings. (Integer) 
            //CRD_ARR() The first MAXCROS records of the array is containing crossing points. (Float) 
            //         The X-coordinate(Lon) and the Y-coordinate(Lat) for a crossing point are stored 
            //         in adjacent cells of the array.
            //DVEK()   The first MAXCROS records of this vector is containing distances to boundary crossings. (Float) CVEK()
            //CVEK()   The first MAXCROS records of this vector is containing area country codes
            //NCROS    Equal to MIN(MAXCROS, the number of crossings). (Integer)
            //IERROR   Error-code. Errors are given with a false value of ICALL but an existing value for NZOUT.

            int max_num_crd = maxcros;
            float[] temp1 = new float[max_num_crd * 2];
            float[] temp2 = new float[max_num_crd];

            double lonErfOrigo = 0, latErfOrigo = 0;
            // GEOMAP is loaded before GEOALC3, centred on the path midpoint, which is half the
            // range along the azimuth. For a range of 1000 the radius is Math.Round(1000 / 1.9 +
            // 0.5) = Math.Round(526.8) = 527.
            GEOPDAP(_rlon, _rlat, _rrange / 2, _razim, out lonErfOrigo, out latErfOrigo);

            GEOMAP(lonErfOrigo, latErfOrigo, (int)Math.Round((_rrange / 1.9f) + 0.5f, 0));

            _instance.IdwmGEOALC3(
                     ref _rlon,
                     ref _rlat,
                     ref _rrange,
                     ref _razim,
                     ref nq,
                     ref maxcros,
                     temp1,
                     temp2,
                     countryCodes,
                     out ncros,
                     out ierror);

            if (ierror == 0)
            {
                List<double> _dists = new List<double>();
                List<bool> _isLand = new List<bool>();
                string country;
                string ctry = countryCodes.ToString();
                for (int i = 0; i < ncros; i++)
                {
                    _dists.Add(temp2[i]);
                    // Assumes three characters per crossing in the code buffer, matching its 3 ×
                    // maxcros capacity.
                    country = ctry.Substring(i * 3, 3);

                    //The country code '+++' indicates, that a border between water areas occours
                    if ((country != "+++")
                        && !string.IsNullOrWhiteSpace(country)
                        )
                    {
                        throw new ApplicationException("unexpected output from IDWM GEOALC3");
                    }

                    // true is recorded for "+++" and false for a blank code.
                    _isLand.Add(country == "+++");
                }
                CompressDistancesAndIsLand(_dists, _isLand);
                dists = _dists.ToArray();
                isLand = _isLand.ToArray();
            }
            else
            {
                throw new ApplicationException("error in GEOALC3: must increase maxcros by at least " + ierror);
            }
        }

        /// <summary>
        /// Walks backwards so that RemoveAt never shifts an index still to be visited. Each element
        /// equal in flag to its predecessor folds its distance into that predecessor. Example:
        /// distances [10, 20, 5] with flags [true, true, false] become [30, 5] with [true, false].
        /// </summary>
        static private void CompressDistancesAndIsLand(List<double> _dists, List<bool> _isLand)
        {
            for (int i = _isLand.Count - 1; i > 0; i--)
            {
                if (_isLand[i] == _isLand[i - 1])
                {
                    _dists[i - 1] += _dists[i];
                    _dists.RemoveAt(i);
                    _isLand.RemoveAt(i);
                }
            }
        }

        /// <summary>
        /// Packs the point into a two-element array. The contour length is halved into a vertex
        /// count, so an odd trailing value is ignored. The native boolean is returned directly.
        /// </summary>
        static public bool GEOPIA2(double rlon, double rlat, double[] contour)
        {
            double[] pt = new double[2];
            pt[0] = rlon;
            pt[1] = rlat;
            int nu = contour.Length / 2;
            return _instance.IdwmD_GEOPIA2(pt, contour, ref nu);
        }

        /// <summary>
        /// Same packing as GEOPIA2, but calls the GEOPIA2M routine.
        /// </summary>
        static public bool GEOPIA2M(double rlon, double rlat, double[] contour)
        {
            double[] pt = new double[2];
            pt[0] = rlon;
            pt[1] = rlat;
            int nu = contour.Length / 2;
            return _instance.IdwmD_GEOPIA2M(pt, contour, ref nu);
        }

        /// <summary>
        /// Narrows the contour to float and asks for up to 300 codes. It reads NUM_CTY
        /// three-character fields from the buffer and skips any that trim to empty.
        /// </summary>
        static public List<string> GetCtriesInArea(double[] D_CRD_ARR)
        {
            WDBUNIT();

            int MAX_NUM_CTY = 300;

            StringBuilder CTYVEK = new StringBuilder(MAX_NUM_CTY * 3);
            int LUN_ERR = 0;

            float[] CRD_ARR = new float[D_CRD_ARR.Length];
            for (int i = 0; i < CRD_ARR.Length; i++)
                CRD_ARR[i] = (float)D_CRD_ARR[i];

            int max_num_crd = CRD_ARR.Length / 2;
            int NUM_CTY = 0;
            int NUM_CRD;

            //CALL GEOCIA (CRD_ARR, MAX_NUM_CRD, LUN_ERR, CTYVEK, NUM_CTY, MAX_NUM_CTY, IERROR) 
            //Output parameters are NUM_CTY, CTYVEK, IERROR 
            _instance.IdwmGEOCIA(
                                 CRD_ARR,
                                 ref max_num_crd,
                                 ref LUN_ERR,
                                 "",
                                 ref MAX_NUM_CTY,
                                 out NUM_CTY,
                                 CTYVEK,
                                 out NUM_CRD);

            List<string> retList = new List<string>(NUM_CTY);
            for (int i = 0; i < NUM_CTY; i++)
            {
                string ctry = CTYVEK.ToString(3 * i, 3).Trim();
                if (ctry.Length > 0)
                    retList.Add(ctry);
            }
            return retList;

        }

        /// <summary>
        /// Float overload of the same lookup, passing the caller's array without copying it.
        /// </summary>
        static public List<string> GetCtriesInArea(float[] CRD_ARR)
        {
            WDBUNIT();

            int MAX_NUM_CTY = 300;

            StringBuilder CTYVEK = new StringBuilder(MAX_NUM_CTY * 3);
            int LUN_ERR = 0;

            int max_num_crd = CRD_ARR.Length / 2;
            int NUM_CRD;
            int NUM_CTY;

            //CALL GEOCIA (CRD_ARR, MAX_NUM_CRD, LUN_ERR, CTYVEK, NUM_CTY, MAX_NUM_CTY, IERROR) 
            //Output parameters are NUM_CTY, CTYVEK, IERROR 
            _instance.IdwmGEOCIA(
                                 CRD_ARR,
                                 ref max_num_crd,
                                 ref LUN_ERR,
                                 "",
                                 ref MAX_NUM_CTY,
                                 out NUM_CTY,
                                 CTYVEK,
                                 out NUM_CRD);

            List<string> retList = new List<string>(NUM_CTY);
            for (int i = 0; i < NUM_CTY; i++)
            {
                string ctry = CTYVEK.ToString(3 * i, 3).Trim();
                if (ctry.Length > 0) retList.Add(ctry);
            }
            return retList;

        }

        /// <summary>
        /// Mutates and returns the list it is given. A null exclusion excludes nothing, and an adm
        /// already present is not added twice.
        /// </summary>
        public static List<string> addDistinctAdmtoList(List<string> _result, string admToExclude, string adm)
        {
            if (admToExclude == null || admToExclude != adm)
            {
                if (!_result.Contains(adm))
                    _result.Add(adm);
            }
            return _result;
        }


        /// <summary>
        /// The two OS overloads pass isForOS = true, and the two Broadcasting overloads below pass
        /// false. That flag only changes the second value added for "XWB".
        /// </summary>
        static public List<string> GetAdmsInAreaForOS(float[] CRD_ARR, string admToExclude)
        {
            WDBUNIT();

            return GetAdmsInAreaForExam(CRD_ARR, admToExclude, true);
        }

        static public List<string> GetAdmsInAreaForOS(float[] CRD_ARR)
        {
            WDBUNIT();

            return GetAdmsInAreaForExam(CRD_ARR, true);
        }

        static public List<string> GetAdmsInAreaForBroadcastingOr1000Km(float[] CRD_ARR, string admToExclude)
        {
            WDBUNIT();

            return GetAdmsInAreaForExam(CRD_ARR, admToExclude, false);
        }

        static public List<string> GetAdmsInAreaForBroadcastingOr1000Km(float[] CRD_ARR)
        {
            WDBUNIT();

            return GetAdmsInAreaForExam(CRD_ARR, false);
        }

        /// <summary>
        /// Maps a single code through GEOCTYA, except for three codes with fixed replacements:
        /// "AOE" gives one value, "XGZ" one value and "XWB" two. The lookup runs even when its
        /// result is not used.
        /// </summary>
        public static List<string> GetAdmsForOSExam(string ctry)
        {
            WDBUNIT();

            List<string> adms = new List<string>();
            string adm = GEOCTYA(ctry);

            if (ctry == "AOE")
            {
                adms.Add("MRC");
            }
            else if (ctry == "XGZ")
            {
                adms.Add("PSE");
            }
            else if (ctry == "XWB")
            {
                adms.Add("PSE");
                adms.Add("ISR");
            }
            else
            {
                adms.Add(adm);
            }
            return adms;
        }


        static public List<string> GetAdmsInAreaForExam(float[] CRD_ARR, bool isForOS)
        {
            return GetAdmsInAreaForExam(CRD_ARR, null, isForOS);
        }

        /// <summary>
        /// Collects the codes inside the contour and maps each one as in GetAdmsForOSExam. For
        /// "XWB" the second value is "ISR" when isForOS is set and "XYZ" otherwise. Duplicates and
        /// the excluded value are dropped, and the list is sorted before it is returned.
        /// </summary>
        static public List<string> GetAdmsInAreaForExam(float[] CRD_ARR, string admToExclude, bool isForOS)
        {
            WDBUNIT();

            List<string> adms = new List<string>();

            string adm;

            List<string> ctries = GetCtriesInArea(CRD_ARR);
            for (int i = 0; i < ctries.Count; i++)
            {
                string cty = ctries[i];
                adm = GEOCTYA(cty);
                if (cty == "AOE")
                {
                    adms = addDistinctAdmtoList(adms, admToExclude, "MRC");
                }
                else if (cty == "XGZ")
                {
                    adms = addDistinctAdmtoList(adms, admToExclude, "PSE");
                }
                else if (cty == "XWB")
                {
                    adms = addDistinctAdmtoList(adms, admToExclude, "PSE");
                    adms = addDistinctAdmtoList(adms, admToExclude, isForOS ? "ISR" : "XYZ");
                }
                else
                {
                    adms = addDistinctAdmtoList(adms, admToExclude, adm);
                }


            }
            adms.Sort();
            return adms;

        }

        /// <summary>
        /// Pads the code to three characters, then trims the native result and cuts it to at most
        /// three characters.
        /// </summary>
        static public string GEOCTYA(string ctry)
        {
            WDBUNIT();

            while (ctry.Length < 3)
            {
                ctry = ctry + " ";
            }

            StringBuilder adm = new StringBuilder(3);

            _instance.IdwmGEOCTYA(ctry, adm);

            string ret = adm.ToString().Trim();
            if (ret.Length > 3)
            {
                ret = ret.Substring(0, 3);
            }
            ret = ret.Trim();

            return ret;
        }

        #region GEODTA3_MOD 
        /// <summary>
        /// The window WND must be computed from the contour before GEODTA3 runs, because GEODTA3
        /// reads the four values that GEOWND writes. The vertex count is the array length halved.
        /// </summary>
        static public void GEODTA3_MOD(
                double _RLON,
                double _RLAT,
                double[] _CRD_ARR,
                out double _RLONNR,
                out double _RLATNR,
                out double _RDIST,
                out double _RAZIM)
        {

            WDBUNIT();

            int max_num_crd = _CRD_ARR.Length / 2;
            double[] WND = new double[4];
            _instance.IdwmD_GEOWND(_CRD_ARR, ref max_num_crd, WND);
            _instance.IdwmD_GEODTA3(
                ref _RLON,
                ref _RLAT,
                WND,
                ref max_num_crd,
                _CRD_ARR,
                out _RLONNR,
                out _RLATNR,
                out _RDIST,
                out _RAZIM);
        } 
        #endregion

        /// <summary>
        /// Tests only the first vertex of each contour for containment, then checks for boundary
        /// crossings. Full containment is caught this way because the inner contour's first vertex
        /// lies inside the outer one.
        /// </summary>
        static public bool DoContoursIntersectOrAreOneInsideTheOther(double[] contour1, double[] contour2)
        {
            // does contour1 contain a point in contour2?
            if (GEOPIA2(contour1[0], contour1[1], contour2))
                return true;

            // does contour2 contain a point in contour1?
            if (GEOPIA2(contour2[0], contour2[1], contour1))
                return true;

            // do the contours intersect?
            if (DoContoursIntersect(contour1, contour2))
                return true;
            return false;
        }

        /// <summary>
        /// Any crossing reported by GEOC2L counts as an intersection.
        /// </summary>
        static public bool DoContoursIntersect(double[] contour1, double[] contour2)
        {
            return GEOC2L(contour1, contour2).Length != 0;
        }

        /// <summary>
        /// The azimuth step uses integer division, so 7 points give a step of 51 and azimuths 0 to
        /// 306. More than 360 points give a step of 0, so every point lies at azimuth 0. Zero
        /// points throw DivideByZeroException. Results are stored as interleaved float lon,lat
        /// pairs.
        /// </summary>
        static public float[] CalculateCircle(int no_points, double _rlon, double _rlat, double _rdist)
        {
            float[] circle = new float[no_points * 2];
            int azimuth_step = 360 / no_points;

            for (int i = 0; i < no_points; i++)
            {
                double c_lon, c_lat;
                double azimuth = i * azimuth_step;

                _instance.IdwmD_GEOPDAP(ref _rlon, ref _rlat, ref _rdist, ref azimuth, out c_lon, out c_lat);

                circle[2 * i] = (float)c_lon;
                circle[2 * i + 1] = (float)c_lat;

            }

            return circle;
        }

        /// <summary>
        /// Once-only flag for GEOPRMS. It is set only after a successful call, so a failed call is
        /// retried next time.
        /// </summary>
        private static bool isGEOPRMS = false;

        /// <summary>
        /// Opens the database unit and calls the native routine with IOPT 4. A nonzero IERPR throws
        /// and leaves the flag false.
        /// </summary>
        public static void GEOPRMS()
        {
            if (isGEOPRMS)
            {
                return;
            }

            WDBUNIT();
            int IOPT = 4;
            int IERPR;
            _instance.IdwmGEOPRMS(ref IOPT, out IERPR);

            if (IERPR != 0)
            {
                throw new ApplicationException("GEOPRMS ierror = " + IERPR);
            }
            isGEOPRMS = true;

        }

        /// <summary>
        /// Forwards every argument unchanged without calling WDBUNIT or GEOPRMS.
        /// </summary>
        static public void GEOPRML_With_Init(
                        ref Int32 ITYPE,
                        [In]
                        float[] WND,
                        ref Int32 MAX_NUM_CRD,
                        [In, Out]
                    float[] CRD_ARR,
                        out Int32 NUM_CRD,
                        out Int32 IREST,
                        out bool NOMORE)
        {
            _instance.IdwmGEOPRML(ref ITYPE, WND, ref MAX_NUM_CRD, CRD_ARR, out NUM_CRD, out IREST, out NOMORE);

        }

        /// <summary>
        /// DateTime ticks are 100-nanosecond units, so dividing the difference by 10,000,000 gives
        /// elapsed seconds.
        /// </summary>
        private static double Secs(long oldTicks)
        {
            return (DateTime.Now.Ticks - oldTicks) / 10000000.0;

        }

        #region GEOCGLCO 
        /// <summary>
        /// Allows up to 23 crossings, throws on any nonzero ierror, and copies the first ncros
        /// lon,lat pairs into an array of exact size.
        /// </summary>
        static public double[] GEOCGLCO(
               double _rplonRdn,
               double _rplatRdn,
               double _dist,
               double _azm,
               double[] line1)
        {
            int n1 = line1.Length / 2;
            int maxcros = 23;
            double[] rarr = new double[maxcros * 2];
            int[] nhtype = new int[maxcros];
            int ncros, ierror;


            _instance.IdwmD_GEOCGLCO(
                    ref _rplonRdn,
                    ref _rplatRdn,
                    ref _dist,
                    ref _azm,
                    line1,
                    ref n1,
                    ref maxcros,
                    rarr,
                    out ncros,
                    out ierror,
                    nhtype);

            if (ierror != 0)
                throw new Exception("need to increase MAXCROS");
            double[] temp = new double[ncros * 2];
            for (int i = 0; i < ncros * 2; i++)
                temp[i] = rarr[i];

            return temp;
        } 
        #endregion

        #region GEOMAP 
        /// <summary>
        /// Sends the centre as RARR[0] = lon and RARR[2] = lat, leaving slots 1 and 3 at zero. The
        /// mode is 1, and the radius goes in the third argument.
        /// </summary>
        static public void GEOMAP(double rLon, double rLat, int radius)
        {
            WDBUNIT();

            int nq = 1;
            float[] RARR = new float[4];
            RARR[0] = (float)rLon;
            RARR[2] = (float)rLat;
            int NRADAR = radius;
            _instance.IdwmGEOMAP(ref nq, RARR, ref NRADAR);

        }

        
        /// <summary>
        /// Sends the window as min lon, min lat, max lon, max lat, with mode 2 and a zero third
        /// argument.
        /// </summary>
        static public void GEOMAP(double rLonMin, double rLonMax, double rLatMin, double rLatMax)
        {
            WDBUNIT();

            int nw = 2;
            float[] c = new float[4];
            c[0] = (float)rLonMin;
            c[1] = (float)rLatMin;
            c[2] = (float)rLonMax;
            c[3] = (float)rLatMax;
            int noshow = 0;
            _instance.IdwmGEOMAP(ref nw, c, ref noshow);

        }  



        /// <summary>
        /// Same window layout and mode as the four-argument GEOMAP, but sent to the GEOPRM routine.
        /// </summary>
        static public void GEOPRM_for_external_call(double rLonMin, double rLonMax, double rLatMin, double rLatMax)
        {
            WDBUNIT();

            int nw = 2;
            float[] c = new float[4];
            c[0] = (float)rLonMin;
            c[1] = (float)rLatMin;
            c[2] = (float)rLonMax;
            c[3] = (float)rLatMax;
            int noshow = 0;
            _instance.IdwmGEOPRM(ref nw, c, ref noshow);

        } 
        #endregion

        /// <summary>
        /// Maps the native result 1, 2 or 3 to "A", "B" or "C". A result of 0 throws with the point
        /// in the message, and any other value throws as unknown.
        /// </summary>
        static public string GE75NZ(double _rlon, double _rlat)
        {
            WDBUNIT();
            
            float rlon = (float)_rlon;
            float rlat = (float)_rlat;
            
            int INZ;
            _instance.IdwmGE75NZ(ref rlon, ref rlat, out INZ);
            switch (INZ)
            {
                case 0:
                    throw new ApplicationException("IDWM.GE75NZ: point (lon,lat): (" + _rlon + ", " + _rlat + ") is situated outside Region 1 and Region 3");
                case 1:
                    return "A";
                case 2:
                    return "B";
                case 3:
                    return "C";
                default:
                    throw new ApplicationException("IDWM.GE75NZ: unknown value INZ = " + INZ);
            }

        }



        #region Useful GetValueMethods
        /// <summary>
        /// Infinities are mapped directly. Other values go through their decimal string form, so a
        /// float such as 0.1f widens to 0.1 rather than 0.100000001490116. Formatting and parsing
        /// both use the current culture.
        /// </summary>
        static private double FloatToDouble(float f)
        {
            if (Single.IsInfinity(f))
            {
                if (Single.IsNegativeInfinity(f)) return Double.NegativeInfinity;
                return Double.PositiveInfinity;
            }
            return Double.Parse("" + f);
        }



        static private double[] FloatToDouble(float[] ff)
        {
            double[] dd = new double[ff.Length];
            for (int i = 0; i < ff.Length; i++)
                dd[i] = FloatToDouble(ff[i]);
            return dd;
        }


        /// <summary>
        /// Pads a short input by appending two spaces, so "F" becomes "F  ". It requests up to 512
        /// results within range 1000 using lunCCDI as it stands. Only trimmed, non-blank,
        /// all-letter codes other than "ATA" are kept.
        /// </summary>
        public static List<string> GetGeoAreasWithin1000km(string g)
        {


            WDBUNIT();
            List<string> adms = new List<string>();

            StringBuilder cty = new StringBuilder(3);
            cty.Append(g);
            if (cty.Length < 3)
                cty.Append("  ");

            var rrange = 1000;

            int NUMGE = 512;
            StringBuilder cry_arr = new StringBuilder(3 * NUMGE);
            int[] idwk = new int[NUMGE];
            int ndwk, ierr;
            int jj = 0;
            // jj is passed as 0 by ref, and the idwk values are not read afterwards.
            _instance.IdwmGEOCRDN(ref lunCCDI, ref jj, cty, ref rrange, ref NUMGE, cry_arr, idwk, out ndwk, out ierr);
            var tst = cry_arr.ToString();

            for (int i = 0; i < ndwk; i++)
            {
                string sub = tst.Substring(i * 3, 3);
                sub = sub.Trim();
                if (!string.IsNullOrWhiteSpace(sub) )
                {
                    var found = false;
                    for (int k = 0; k < sub.Length; k++)
                    {
                        if (!Char.IsLetter(sub[k])) { found = true; break; }
                    }
                    if(!found && sub != "ATA")
                    adms.Add(sub);
                }
            }

            return adms;

        }

        public static int GEOCCD(string geo1, string geo2)
        {
            GEOCCDI();
            StringBuilder g1 = new StringBuilder();
            g1.Append(geo1);

            StringBuilder g2 = new StringBuilder();
            g2.Append(geo2);

            float lon1, lat1, lon2, lat2;
            int ncc;
            _instance.IdwmGEOCCD(g1, g2, out lon1, out lat1, out lon2, out lat2, out ncc);

            return ncc;
        }


        /// <summary>
        /// Inputs are in radians. The box tests compare the test point's longitude with the
        /// reference point's latitude. The first seven boxes answer true and the next four answer
        /// false. Only points outside all of them reach the native propagation check.
        /// </summary>
        public static bool IsInRrcArea(double _refPtLonRdn, double _refPtLatRdn, double _testPtLonRdn, double _testPtLatRdn)
        {
            float rlon, rlat;

            float rrange, razim;

            // Converts degree bounds to radians, so 60 degrees becomes about 1.0472.
            var _radConvFactor = (Math.PI / 180);

            if (_testPtLonRdn <= 60 * _radConvFactor && _testPtLonRdn >= -20 * _radConvFactor && _refPtLatRdn <= 60 * _radConvFactor && _refPtLatRdn >= -40 * _radConvFactor)
            {
                return true;

            }
            else if (_testPtLonRdn <= 170 * _radConvFactor && _testPtLonRdn >= -10 * _radConvFactor && _refPtLatRdn <= 90 * _radConvFactor && _refPtLatRdn >= 60 * _radConvFactor)
            {
                return true;
            }
            else if (_testPtLonRdn <= 70 * _radConvFactor && _testPtLonRdn >= 60 * _radConvFactor && _refPtLatRdn <= 60 * _radConvFactor && _refPtLatRdn >= 40 * _radConvFactor)
            {
                return true;
            }
            else if (_testPtLonRdn <= 90 * _radConvFactor && _testPtLonRdn >= 70 * _radConvFactor && _refPtLatRdn <= 60 * _radConvFactor && _refPtLatRdn >= 50 * _radConvFactor)
            {
                return true;
            }
            else if (_testPtLonRdn <= 160 * _radConvFactor && _testPtLonRdn >= 130 * _radConvFactor && _refPtLatRdn <= 60 * _radConvFactor && _refPtLatRdn >= 50 * _radConvFactor)
            {
                return true;
            }
            else if (_testPtLonRdn <= -20 * _radConvFactor && _testPtLonRdn >= -30 * _radConvFactor && _refPtLatRdn <= 60 * _radConvFactor && _refPtLatRdn >= 20 * _radConvFactor)
            {
                return true;
            }
            else if (_testPtLonRdn <= -30 * _radConvFactor && _testPtLonRdn >= -40 * _radConvFactor && _refPtLatRdn <= 50 * _radConvFactor && _refPtLatRdn >= 30 * _radConvFactor)
            {
                return true;
            }
            else if (_testPtLonRdn <= 170 * _radConvFactor && _testPtLonRdn > 60 * _radConvFactor && _refPtLatRdn <= 20 * _radConvFactor && _refPtLatRdn >= -90 * _radConvFactor)
            {
                return false;

            }
            else if (_testPtLonRdn <= 180 * _radConvFactor && _testPtLonRdn > 170 * _radConvFactor)
            {
                return false;
            }
            else if (_testPtLonRdn <= 180 * _radConvFactor && _testPtLonRdn >= 80 * _radConvFactor && _refPtLatRdn <= 40 * _radConvFactor && _refPtLatRdn >= 20 * _radConvFactor)
            {
                return false;
            }
            else if (_testPtLonRdn <= -50 * _radConvFactor && _testPtLonRdn >= -180 * _radConvFactor)
            {
                return false;
            }
            else
            {
                // Points reaching this branch are decided by the native propagation check.
                GEOPRMS(); //Required before GEOPRC3

                rlon = (float)_refPtLonRdn;

                rlat = (float)_refPtLatRdn;

                double dist = 0.00;

                double azim = 0.00;

                // GEOPPDA gives the distance and the azimuth from the reference point to the test
                // point; GEOPRC3 receives them next as its range and azimuth.
                _instance.IdwmD_GEOPPDA(ref _refPtLonRdn, ref _refPtLatRdn, ref _testPtLonRdn, ref _testPtLatRdn, out dist, out azim);

                rrange = (float)dist;

                razim = (float)azim;

                int wmaxcros = 80;

                int ierror, ncros;

                float[] dvek = new float[wmaxcros];

                // The preset marks slots the library does not write. It is what the check below
                // reads when ncros is 0, and since it is below 1000 that case answers true.
                for (int i = 0; i < wmaxcros; i++)
                    dvek[i] = -999.9f;

                float[] crd_arr = new float[wmaxcros * 2];

                float[] time_arr = new float[wmaxcros];

                // A positive ierror means the 80-crossing buffer was too small, and the value is
                // carried into the exception message.
                _instance.IdwmGEOPRC3(ref rlon, ref rlat, ref rrange, ref razim, ref wmaxcros, crd_arr, time_arr, dvek, out ncros, out ierror);

                if (ierror > 0)
                {
                    throw new ApplicationException("error in GEOPRC3: must increase maxcros by at least " + ierror);
                }

                // Only the last crossing decides the result: its boundary distance below 1000
                // means inside. If the native call reports zero crossings, the first slot, still
                // holding its preset value, is read instead.
                if (dvek[Math.Max(ncros - 1, 0)] < 1000)
                    return true;

                else
                {
                    // A last distance above 1000 still answers true when the last two crossing
                    // times differ by less than 1. For example, times 4.2 and 4.9 give 0.7, so the
                    // result is true. Exactly 1000 fails both tests and answers false.
                    if ((ncros > 1) && (dvek[ncros - 1] > 1000) && (time_arr[ncros - 1] - time_arr[ncros - 2]) < 1)
                        return true;
                    else
                        return false;
                }

            }
        }




        #endregion

        #region GEOR837

        /// <summary>
        /// The seven-value probability array is filled by the library but discarded. Only the first
        /// character of the zone buffer is returned, so an empty buffer makes Substring throw.
        /// </summary>
        public static string GEOR837(float rLon, float rLat)
        {
            WDBUNIT();
            StringBuilder rainZone = new StringBuilder(1);
            float[] rainProb = new float[7];
            _instance.IdwmGEOR837(ref rLon, ref rLat, rainZone, rainProb);
            return rainZone.ToString().Substring(0, 1);

        }

        #endregion  

    }
}
