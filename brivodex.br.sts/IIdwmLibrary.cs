/*
 * Declares the calls through which the program reaches a library of geographic routines, so
 * callers depend on this contract rather than on one implementation. All members return void
 * except the two bool members. Scalar inputs mostly travel by ref, and results come back through
 * out parameters. Text goes in as string or travels through StringBuilder, and arrays that the
 * callee both reads and writes are marked In and Out for marshalling.
 */
using System.Runtime.InteropServices;
using System.Text;


namespace brivodex.br.sts
{
	/// <summary>
	/// Internal, so only this assembly can implement or consume it.
	/// </summary>
	internal interface IIdwmLibrary
    {
        /// <summary>
        /// Takes nothing from the caller and reports a single integer through its out parameter.
        /// </summary>
        void IdwmIDWM(out int n);

        void IdwmWDBUNIT(out int lun1);

        void IdwmGEORGN(ref float rlong, ref float rlat, out int irgn);

        void IdwmGEOPLC(ref float rlon, ref float rlat, StringBuilder cty);

        void IdwmGEOPLC2(ref float rlon, ref float rlat, StringBuilder cty);

        /// <summary>
        /// Takes its limit by ref and reports a count, filled text and an irest value, so callers
        /// read all three after the call.
        /// </summary>
        void IdwmGEOEEL(ref float satlon, ref float rmese, ref int maxcty, out int lstcty, StringBuilder ctyv,
            out int irest);

        /// <summary>
        /// crdarr is marked In and Out, so the same array carries values into the call and back
        /// out, and nr, being by ref, can also be changed by the callee.
        /// </summary>
        void IdwmD_GEORDXX(ref int itype, [In][Out] double[] crdarr, ref int nr);

        void IdwmD_GEOPDAP(ref double RLON1, ref double RLAT1, ref double RDIST, ref double RAZIM, out double RLON2,
            out double RLAT2);

        void IdwmGEODWD(ref float RLONLL, ref float RLATLL, ref float RLONUR, ref float RLATUR, ref float DENS,
            ref int NRCTY, string CTYVEK);

        void IdwmGEODCW(ref float RLONLL, ref float RLATLL, ref float RLONUR, ref float RLATUR, ref float DENS,
            string CTY);

        void IdwmGEODC1(ref float RLON, ref float RLAT, string CTY, ref float RRANGE, out float RDIST, out float RAZIM);

        void IdwmGEODC9(ref float RLON, ref float RLAT, string CTY, ref float RRANGE, out float RDIST, out float RAZIM);

        void IdwmGEODCM1(ref float RLON, ref float RLAT, ref float RANGE, ref int IGCTY, string IGCTYC, ref int MAXCTY,
            out int NOCTY, [In][Out] float[] RDIST, [In][Out] float[] RAZIM, StringBuilder CTYCOD, out int IREST);

        /// <summary>
        /// Like IdwmGEOCIW and IdwmGEOPRML, it reports an out bool NOMORE next to a count and a
        /// filled array.
        /// </summary>
        void IdwmGEOLIW(ref int ITYPE, [In][Out] float[] CRD_ARR, ref int MAX_NUM_CRD, out int LINE_ID,
            out int NUM_CRD, StringBuilder BCILR, out bool NOMORE);

        void IdwmGEOCIW(ref int ITYPE, [In][Out] float[] CRD_ARR, ref int MAX_NUM_CRD, out int NUM_CRD,
            StringBuilder ION, out bool NOMORE);

        void IdwmD_GEOPPDA(ref double rlon1, ref double rlat1, ref double rlon2, ref double rlat2, out double rdist,
            out double razim);

        void IdwmD_GEODSTR(ref double rlon1, ref double rlat1, ref double rlon2, ref double rlat2, out double rdist);

        void IdwmD_GEOAXP(ref int IHOW, ref double DIST_MIN, ref int MAX_NUM_CRD, [In][Out] double[] CRD_ARR,
            out int NUM_CRD);

        void IdwmD_GEOC2L([In] double[] CRDLN1, ref int NRPNT1, [In] double[] CRDLN2, ref int NRPNT2, ref int C180,
            ref int IEND, [In][Out] double[] CROSVEK, ref int MAXCROS, out int CROSS, out int IREST);

        /// <summary>
        /// Unlike most members, it takes its text as an In-only StringBuilder and its count as an
        /// In ref, while four coordinate values come back as out floats.
        /// </summary>
        void IdwmGEOCWI([In] ref int NRCTY, [In] StringBuilder CTYVEK, out float RLONLL, out float RLATLL,
            out float RLONUR, out float RLATUR);

        /// <summary>
        /// Matches IdwmD_GEOC2L parameter for parameter, even though its name lacks the D_ prefix,
        /// and adds the trailing IPOSV2 array. That array is Out only, so its incoming contents are
        /// not marshalled in.
        /// </summary>
        void IdwmGEOC2LTD([In] double[] CRDLN1, ref int NRPNT1, [In] double[] CRDLN2, ref int NRPNT2, ref int C180,
            ref int IEND, [In][Out] double[] CROSVEK, ref int MAXCROS, out int CROSS, out int IREST,
            [Out] int[] IPOSV2);

        void IdwmGEOALC3(ref float RLON, ref float RLAT, ref float RRANGE, ref float RAZIM, ref int IWC,
            ref int MAXCROS, [In][Out] float[] CROSVEK, [In][Out] float[] RDIST, [Out] StringBuilder CTYVEK,
            out int CROSS, out int IREST);

        /// <summary>
        /// Returns its result directly as a bool, and neither input array is marshalled back.
        /// </summary>
        bool IdwmD_GEOPIA2([In] double[] POINT, [In] double[] CRD_ARR, ref int NUM_CRD);

        /// <summary>
        /// Has the same signature as IdwmD_GEOPIA2, so callers can switch between the two without
        /// changing arguments.
        /// </summary>
        bool IdwmD_GEOPIA2M([In] double[] POINT, [In] double[] CRD_ARR, ref int NUM_CRD);

        void IdwmGEOCIA([In] float[] CRD_ARR, ref int NUM_CRD, ref int NUM_IGNORE_CTY, string IGNORE_CTY,
            ref int MAXCTY, out int NOCTY, StringBuilder CTYCOD, out int IREST);

        void IdwmGEOCTYA(string CTY, StringBuilder ADM);

        /// <summary>
        /// WND is In and Out here and In-only for IdwmD_GEODTA3, so the array this call fills has
        /// the type that call expects.
        /// </summary>
        void IdwmD_GEOWND([In] double[] CRD_ARR, ref int NUM_CRD, [In][Out] double[] WND);

        void IdwmD_GEODTA3(ref double RLON, ref double RLAT, [In] double[] WND, ref int NUM_CRD,
            [In] double[] CRD_ARR, out double RLONNR, out double RLATNR, out double RDIST, out double RAZIM);

        void IdwmGEOPRMS(ref int zone, out int ierror);

        void IdwmGEOPRML(ref int ITYPE, [In] float[] WND, ref int MAX_NUM_CRD, [In][Out] float[] CRD_ARR,
            out int NUM_CRD, out int IREST, out bool NOMORE);

        void IdwmD_GEOCGLCO(ref double RLON, ref double RLAT, ref double RDIST, ref double RAZIM, [In] double[] CRDLN,
            ref int NUMPNT, ref int MAXCROS, [Out] double[] CROSVEK, out int CROSS, out int IREST, [Out] int[] IPOSV);

        void IdwmGEOMAP(ref int IVAL, [In] float[] ARRAY, ref int IRANGE);

        /// <summary>
        /// Has the same signature as IdwmGEOMAP.
        /// </summary>
        void IdwmGEOPRM(ref int IVAL, [In] float[] ARRAY, ref int IRANGE);

        void IdwmGE75NZ(ref float rlon, ref float rlat, out int INZ);

        void IdwmGEOCRDN(ref int LUNCCD, ref int SORDER, StringBuilder CTY, ref int IDIST, ref int MAXCTY,
            StringBuilder CTYCOD, [In][Out] int[] KMCTY, out int NOCTY, out int IREST);

        void IdwmGEOCCDI(out int UNR);

        /// <summary>
        /// Both text parameters are StringBuilder, so either can carry text back to the caller.
        /// </summary>
        void IdwmGEOCCD(StringBuilder CTY1, StringBuilder CTY2, out float LON1, out float LAT1, out float LON2,
            out float LAT2, out int KM);

        /// <summary>
        /// crossvek, dstvek and prvek are Out only, so the caller passes arrays already allocated,
        /// and their prior contents are not sent.
        /// </summary>
        void IdwmGEOPRC3(ref float refPtLonRdn, ref float refPtLatRdn, ref float range, ref float azm, ref int maxcross,
            [Out] float[] crossvek, [Out] float[] dstvek, [Out] float[] prvek, out int kross, out int irest);

        /// <summary>
        /// RAINZ is a StringBuilder and RPROB is In and Out, so both can carry data back after the
        /// call.
        /// </summary>
        void IdwmGEOR837(ref float RLON, ref float RLAT, StringBuilder RAINZ, [In][Out] float[] RPROB);
    }
}
