/*
 * Exposes the routines of the native library idwm32d.dll through the IIdwmLibrary interface, so
 * callers work against the interface instead of against P/Invoke declarations. Each private static
 * extern binds one exported entry point, and each public instance method forwards its arguments
 * unchanged to the matching extern and returns its result. The class holds no fields, so any state
 * carried from one call to the next lives inside the native library. The DLL is loaded on the
 * first call to any extern, and each entry point is resolved on its own first call.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace brivodex.br.sts
{
    /// <summary>
    /// Instances carry no data, so all of them reach the same static externs and the same loaded
    /// copy of the native library.
    /// </summary>
    class IdwmLibraryInAppFolder : IIdwmLibrary
    {
        /// <summary>
        /// A bare file name with no path, so the runtime locates the DLL through its normal native
        /// library search. If it cannot be found, the first call raises DllNotFoundException, and a
        /// name missing from its exports raises EntryPointNotFoundException when that method is
        /// first called.
        /// </summary>
        private const String DLL_NAME = "idwm32d.dll";

        /// <summary>
        /// No CharSet or CallingConvention is set on any import here, so all of them use the
        /// defaults: the platform's Winapi convention, and ANSI conversion for every String and
        /// StringBuilder argument. Each scalar passed with ref or out goes to the native side as a
        /// pointer to the value.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "IDWM")]
        private static extern void IDWM(out int n);


        /// <summary>
        /// The single int comes back through out, so the native code writes it and any earlier
        /// value in the caller's variable is ignored.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "WDBUNIT")]
        private static extern void WDBUNIT(out int lun1);


        /// <summary>
        /// Both float coordinates are passed by ref, so the native routine receives pointers to the
        /// caller's variables and any value it writes there is seen by the caller.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEORGN")]
        private static extern void GEORGN(ref float rlong, ref float rlat,
                     out int irgn);


        /// <summary>
        /// The StringBuilder is marshaled as a writable ANSI buffer sized by the builder's
        /// Capacity, and its text is copied back after the call. No length argument is passed, so
        /// the caller has to give it enough Capacity beforehand.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOPLC")]
        private static extern void GEOPLC(ref float rlon, ref float rlat,
                          StringBuilder cty);


        [DllImport(DLL_NAME, EntryPoint = "GEOPLC2")]
        private static extern void GEOPLC2(ref float rlon, ref float rlat,
                           StringBuilder cty);


        /// <summary>
        /// ctyv is again a caller-sized StringBuilder buffer. Nothing in the signature ties its
        /// Capacity to maxcty, so keeping the two consistent is left to the caller.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOEEL")]
        private static extern void GEOEEL(
            ref float satlon,
            ref float rmese,
            ref int maxcty,
            out int lstcty,
            StringBuilder ctyv,
            out int irest);


        /// <summary>
        /// Uses doubles instead of floats. crdarr is a blittable double array, so it is pinned,
        /// native writes land directly in the caller's array, and the caller must make it long
        /// enough for whatever is written.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEORDXX")]
        private static extern void D_GEORDXX(ref int itype,
                     [In, Out] double[] crdarr,
                     ref int nr);



        /// <summary>
        /// All six values are doubles. The four inputs go by ref and the two results by out, so
        /// this routine returns its results without any array.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEOPDAP")]
        private static extern void D_GEOPDAP(
            ref double RLON1,
            ref double RLAT1,
            ref double RDIST,
            ref double RAZIM,
            out double RLON2,
            out double RLAT2);




        /// <summary>
        /// CTYVEK is a String, so it is passed as an input-only ANSI copy. Any text the native side
        /// placed in it would never reach the caller, unlike the StringBuilder parameters
        /// elsewhere.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEODWD")]
        private static extern void GEODWD(ref float RLONLL, ref float RLATLL,
                  ref float RLONUR, ref float RLATUR,
                  ref float DENS, ref int NRCTY,
                  String CTYVEK);



        [DllImport(DLL_NAME, EntryPoint = "GEODCW")]
        private static extern void GEODCW(ref float RLONLL, ref float RLATLL,
                      ref float RLONUR, ref float RLATUR,
                      ref float DENS, String CTY);



        /// <summary>
        /// GEODC1 and GEODC9 below have the same signature, so their wrappers are interchangeable
        /// by type and differ only in entry point.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEODC1")]
        private static extern void GEODC1(ref float RLON, ref float RLAT,
                      String CTY, ref float RRANGE,
                      out float RDIST, out float RAZIM);



        [DllImport(DLL_NAME, EntryPoint = "GEODC9")]
        private static extern void GEODC9(ref float RLON, ref float RLAT,
                      String CTY, ref float RRANGE,
                      out float RDIST, out float RAZIM);

        /// <summary>
        /// IGCTYC is an input-only String, while CTYCOD, RDIST and RAZIM are caller-allocated
        /// buffers filled in place. Nothing in the signature lets the marshaler check their sizes
        /// against MAXCTY.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint="GEODCM1")]
        private static extern void GEODCM1(
            ref float RLON,
            ref float RLAT,
            ref float RANGE,
            ref int IGCTY,
            String IGCTYC,
            ref int MAXCTY,
            out int NOCTY,
            [In, Out] float[] RDIST,
            [In, Out] float[] RAZIM,
            StringBuilder CTYCOD,
            out int IREST);



        /// <summary>
        /// NOMORE is an out bool, marshaled by default as a 4-byte Win32 BOOL, so any non-zero
        /// native value reads as true. CRD_ARR is filled in place, and NUM_CRD comes back next to
        /// the caller's MAX_NUM_CRD.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOLIW")]
        private static extern void GEOLIW(ref int ITYPE,
                     [In, Out] float[] CRD_ARR,
                      ref int MAX_NUM_CRD,
                       out int LINE_ID,
                       out int NUM_CRD,
                      StringBuilder BCILR,
                       out bool NOMORE);


        /// <summary>
        /// Follows the GEOLIW pattern without LINE_ID, with ION as the StringBuilder output. NOMORE
        /// again travels as a 4-byte BOOL.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOCIW")]
        private static extern void GEOCIW(ref int ITYPE,
                     [In, Out] float[] CRD_ARR,
                      ref int MAX_NUM_CRD,
                       out int NUM_CRD,
                       StringBuilder ION,
                       out bool NOMORE);



        /// <summary>
        /// Takes two pairs of doubles and returns two doubles. D_GEODSTR below has the same four
        /// inputs but returns only rdist.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEOPPDA")]
        private static extern void D_GEOPPDA(
            ref double rlon1,
            ref double rlat1,
            ref double rlon2,
            ref double rlat2,
            out double rdist,
            out double razim);



        [DllImport(DLL_NAME, EntryPoint = "D_GEODSTR")]
        private static extern void D_GEODSTR(
            ref double rlon1,
            ref double rlat1,
            ref double rlon2,
            ref double rlat2,
            out double rdist);

        /// <summary>
        /// IHOW, DIST_MIN and MAX_NUM_CRD are inputs. CRD_ARR is marked both In and Out, so its
        /// contents can differ after the call.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEOAXP")]
        private static extern void D_GEOAXP(ref int IHOW,
                     ref double DIST_MIN,
                      ref int MAX_NUM_CRD,
                     [In, Out] double[] CRD_ARR,
                      out int NUM_CRD);


        /// <summary>
        /// CRDLN1 and CRDLN2 are marked [In], but blittable arrays are pinned rather than copied,
        /// so the [In] attribute does not keep native writes from reaching them. CROSVEK is filled
        /// in place.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEOC2L")]
        private static extern void D_GEOC2L([In] double[] CRDLN1,
                     ref int NRPNT1,
                     [In] double[] CRDLN2,
                     ref int NRPNT2,
                     ref int C180,
                     ref int IEND,
                     [In, Out]double[] CROSVEK,
                     ref int MAXCROS,
                     out int CROSS,
                     out int IREST);


        /// <summary>
        /// CTYVEK is a StringBuilder marked [In], so its text is passed to the native routine but
        /// not copied back. Here it serves as input, unlike the other StringBuilder parameters. The
        /// four bounds come back as out floats.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOCWI")]
        private static extern void GEOCWI([In]ref int NRCTY,
                      [In]  StringBuilder CTYVEK,
                      out float RLONLL,
                      out float RLATLL,
                      out float RLONUR,
                      out float RLATUR);


        /// <summary>
        /// Takes the same arguments as D_GEOC2L plus IPOSV2, an [Out] int array. Because it is
        /// blittable, it is pinned and the caller's array receives the values directly.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOC2LTD")]
        private static extern void GEOC2LTD([In]double[] CRDLN1,
                     ref int NRPNT1,
                     [In]double[] CRDLN2,
                     ref int NRPNT2,
                     ref int C180,
                     ref int IEND,
                     [In, Out]double[] CROSVEK,
                     ref int MAXCROS,
                     out int CROSS,
                     out int IREST,
                     [Out]int [] IPOSV2
             );

        /// <summary>
        /// CTYVEK is marked [Out], so the marshaler does not copy the builder's current text in. It
        /// hands over a buffer of the builder's Capacity and copies the result back.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOALC3")]
        private static extern void GEOALC3(
            ref float RLON,
            ref float RLAT,
            ref float RRANGE,
            ref float RAZIM,
            ref int IWC,
            ref int MAXCROS,
            [In, Out] float[] CROSVEK,
            [In, Out] float[] RDIST,
            [Out] StringBuilder CTYVEK,
            out int CROSS,
            out int IREST);

        /// <summary>
        /// The bool result is marshaled as a 4-byte Win32 BOOL, so any non-zero native value
        /// becomes true. D_GEOPIA2M below has the same signature.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEOPIA2")]
        private static extern bool D_GEOPIA2([In] double[] POINT,
                     [In] double[] CRD_ARR,
                      ref int NUM_CRD);

        [DllImport(DLL_NAME, EntryPoint = "D_GEOPIA2M")]
        private static extern bool D_GEOPIA2M([In] double[] POINT,
                      [In] double[] CRD_ARR,
                       ref int NUM_CRD);

        /// <summary>
        /// NUM_IGNORE_CTY and IGNORE_CTY go in together, with IGNORE_CTY as an input-only ANSI
        /// string. CTYCOD comes back in the caller-sized StringBuilder.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOCIA")]
        private static extern void GEOCIA(
            [In] float[] CRD_ARR,
            ref int NUM_CRD,
            ref int NUM_IGNORE_CTY,
            String IGNORE_CTY,
            ref int MAXCTY,
            out int NOCTY,
            StringBuilder CTYCOD,
            out int IREST);


        /// <summary>
        /// CTY is input only. ADM is the output buffer, and the caller sets its Capacity.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOCTYA")]
        private static extern void GEOCTYA(String CTY,
                       StringBuilder ADM);

        /// <summary>
        /// WND is [In, Out] and written in place, while CRD_ARR is declared input only.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEOWND")]
        private static extern void D_GEOWND([In] double[] CRD_ARR,
                     ref int NUM_CRD,
                     [In, Out] double[] WND);


        [DllImport(DLL_NAME, EntryPoint = "D_GEODTA3")]
        private static extern void D_GEODTA3(
            ref double RLON, ref double RLAT,
            [In] double[] WND,
            ref int NUM_CRD,
            [In] double[] CRD_ARR,
            out double RLONNR,
            out double RLATNR,
            out double RDIST,
            out double RAZIM);

        /// <summary>
        /// zone goes in by ref and ierror comes back as an out int.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOPRMS")]
        private static extern void GEOPRMS(ref int zone, out int ierror);


        /// <summary>
        /// WND is an [In] float array and CRD_ARR is [In, Out]. They are returned together with
        /// NUM_CRD, IREST and an out bool NOMORE that uses the 4-byte BOOL conversion.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOPRML")]
        private static extern void GEOPRML(ref int ITYPE,
                       [In] float[] WND,
                       ref int MAX_NUM_CRD,
                       [In, Out] float[] CRD_ARR,
                       out int NUM_CRD,
                       out int IREST,
                       out bool NOMORE
        );

        /// <summary>
        /// CROSVEK and IPOSV are marked [Out]. As blittable arrays they are pinned and written
        /// directly, so the caller must allocate both before the call.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "D_GEOCGLCO")]
        private static extern void D_GEOCGLCO(
            ref double RLON,
            ref double RLAT,
            ref double RDIST,
            ref double RAZIM,
            [In] double[] CRDLN,
            ref int NUMPNT,
            ref int MAXCROS,
            [Out] double[] CROSVEK,
            out int CROSS,
            out int IREST,
           [Out] int[] IPOSV);

        /// <summary>
        /// GEOMAP and GEOPRM below share one signature: an int by ref, a float array passed in, and
        /// a second int by ref.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOMAP")]
        private static extern void GEOMAP(ref int IVAL,
                   [In] float[] ARRAY,
                   ref int IRANGE);

        [DllImport(DLL_NAME, EntryPoint = "GEOPRM")]
        private static extern void GEOPRM(ref int IVAL,
                   [In] float[] ARRAY,
                   ref int IRANGE);

        [DllImport(DLL_NAME, EntryPoint = "GE75NZ")]
        private static extern void GE75NZ(
            ref float rlon,
            ref float rlat,
            out int INZ);

        /// <summary>
        /// Unlike most routines here, CTY is a StringBuilder instead of a String, so its text goes
        /// in and whatever the native side leaves in it is copied back. KMCTY is an int array
        /// filled in place.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOCRDN")]
        private static extern void GEOCRDN(
            ref int LUNCCD,
            ref int SORDER,
            StringBuilder CTY,
            ref int IDIST,
            ref int MAXCTY,
            StringBuilder CTYCOD,
            [In,Out] int [] KMCTY,
            out int NOCTY,
            out int IREST);



        /// <summary>
        /// The one int comes back only through out.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOCCDI")]
        private static extern void GEOCCDI(out int UNR);

        /// <summary>
        /// CTY1 and CTY2 are both StringBuilders, so they go in and can come back changed. The
        /// coordinates and KM come back through out values.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOCCD")]
        private static extern void GEOCCD(StringBuilder CTY1,
                      StringBuilder CTY2,
                      out float LON1,
                      out float LAT1,
                      out float LON2,
                      out float LAT2,
                      out int KM);

        /// <summary>
        /// The three output arrays are [Out] blittable float arrays, pinned and written in place.
        /// kross and irest come back alongside them.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOPRC3")]
        private static extern void GEOPRC3(ref float refPtLonRdn,
        ref float refPtLatRdn, ref float range, ref float azm,
        ref int maxcross, [Out]float[] crossvek, [Out]float[] dstvek,
        [Out]float[] prvek, out int kross, out int irest);

        /// <summary>
        /// RAINZ is a caller-sized StringBuilder buffer and RPROB is a float array filled in place.
        /// </summary>
        [DllImport(DLL_NAME, EntryPoint = "GEOR837")]
        private static extern void GEOR837(
            ref float RLON,
            ref float RLAT,
            StringBuilder RAINZ,
            [In,Out]float[] RPROB);

        /// <summary>
        /// The public wrappers take arrays without marshaling attributes. Direction and pinning
        /// come from the attributes on the private declaration each wrapper calls, so changing that
        /// behaviour means changing those declarations.
        /// </summary>
        public void IdwmD_GEOAXP(ref int IHOW, ref double DIST_MIN, ref int MAX_NUM_CRD, double[] CRD_ARR, out int NUM_CRD)
        {
            D_GEOAXP(ref IHOW, ref DIST_MIN, ref MAX_NUM_CRD, CRD_ARR, out NUM_CRD);
        }

        /// <summary>
        /// CROSVEK must already be allocated by the caller, because D_GEOC2L writes into the pinned
        /// array and is given only MAXCROS.
        /// </summary>
        public void IdwmD_GEOC2L(double[] CRDLN1, ref int NRPNT1, double[] CRDLN2, ref int NRPNT2, ref int C180, ref int IEND, double[] CROSVEK, ref int MAXCROS, out int CROSS, out int IREST)
        {
            D_GEOC2L(CRDLN1, ref NRPNT1, CRDLN2, ref NRPNT2, ref C180, ref IEND, CROSVEK, ref MAXCROS, out CROSS, out IREST);
        }

        public void IdwmD_GEOCGLCO(ref double RLON, ref double RLAT, ref double RDIST, ref double RAZIM, double[] CRDLN, ref int NUMPNT, ref int MAXCROS, double[] CROSVEK, out int CROSS, out int IREST, int[] IPOSV)
        {
            D_GEOCGLCO(ref RLON, ref RLAT, ref RDIST, ref RAZIM, CRDLN, ref NUMPNT, ref MAXCROS, CROSVEK, out CROSS, out IREST, IPOSV);
        }

        public void IdwmD_GEODSTR(ref double rlon1, ref double rlat1, ref double rlon2, ref double rlat2, out double rdist)
        {
            D_GEODSTR(ref rlon1, ref rlat1, ref rlon2, ref rlat2, out rdist);
        }

        public void IdwmD_GEODTA3(ref double RLON, ref double RLAT, double[] WND, ref int NUM_CRD, double[] CRD_ARR, out double RLONNR, out double RLATNR, out double RDIST, out double RAZIM)
        {
            D_GEODTA3(ref RLON, ref RLAT, WND, ref NUM_CRD, CRD_ARR, out RLONNR, out RLATNR, out RDIST, out RAZIM);
        }

        public void IdwmD_GEOPDAP(ref double RLON1, ref double RLAT1, ref double RDIST, ref double RAZIM, out double RLON2, out double RLAT2)
        {
            D_GEOPDAP(ref RLON1, ref RLAT1, ref RDIST, ref RAZIM, out RLON2, out RLAT2);
        }

        /// <summary>
        /// Returns the extern's bool unchanged, so true here means exactly a non-zero BOOL from the
        /// native side.
        /// </summary>
        public bool IdwmD_GEOPIA2(double[] POINT, double[] CRD_ARR, ref int NUM_CRD)
        {
            return D_GEOPIA2(POINT, CRD_ARR, ref NUM_CRD);
        }

        public bool IdwmD_GEOPIA2M(double[] POINT, double[] CRD_ARR, ref int NUM_CRD)
        {
            return D_GEOPIA2M(POINT, CRD_ARR, ref NUM_CRD);
        }

        public void IdwmD_GEOPPDA(ref double rlon1, ref double rlat1, ref double rlon2, ref double rlat2, out double rdist, out double razim)
        {
            D_GEOPPDA(ref rlon1, ref rlat1, ref rlon2, ref rlat2, out rdist, out razim);
        }

        public void IdwmD_GEORDXX(ref int itype, double[] crdarr, ref int nr)
        {
            D_GEORDXX(ref itype, crdarr, ref nr);
        }

        public void IdwmD_GEOWND(double[] CRD_ARR, ref int NUM_CRD, double[] WND)
        {
            D_GEOWND(CRD_ARR, ref NUM_CRD, WND);
        }

        public void IdwmGE75NZ(ref float rlon, ref float rlat, out int INZ)
        {
            GE75NZ(ref rlon, ref rlat, out INZ);
        }

        /// <summary>
        /// Forwards all eleven arguments in order. CROSVEK, RDIST and CTYVEK must already be
        /// allocated by the caller.
        /// </summary>
        public void IdwmGEOALC3(ref float RLON, ref float RLAT, ref float RRANGE, ref float RAZIM, ref int IWC, ref int MAXCROS, float[] CROSVEK, float[] RDIST, StringBuilder CTYVEK, out int CROSS, out int IREST)
        {
            GEOALC3(ref RLON,  ref RLAT,  ref RRANGE,  ref RAZIM,  ref IWC,  ref MAXCROS,  CROSVEK,  RDIST,  CTYVEK,  out CROSS,  out IREST);
        }

        public void IdwmGEOC2LTD(double[] CRDLN1, ref int NRPNT1, double[] CRDLN2, ref int NRPNT2, ref int C180, ref int IEND, double[] CROSVEK, ref int MAXCROS, out int CROSS, out int IREST, int[] IPOSV2)
        {
            GEOC2LTD(CRDLN1, ref NRPNT1, CRDLN2, ref NRPNT2, ref C180, ref IEND, CROSVEK, ref MAXCROS, out CROSS, out IREST, IPOSV2);
        }

        /// <summary>
        /// CTY1 and CTY2 need enough Capacity for any text the native side writes back into them.
        /// </summary>
        public void IdwmGEOCCD(StringBuilder CTY1, StringBuilder CTY2, out float LON1, out float LAT1, out float LON2, out float LAT2, out int KM)
        {
            GEOCCD(CTY1, CTY2, out LON1, out LAT1, out LON2, out LAT2, out KM);
        }

        public void IdwmGEOCCDI(out int UNR)
        {
            GEOCCDI(out UNR);
        }

        public void IdwmGEOCIA(float[] CRD_ARR, ref int NUM_CRD, ref int NUM_IGNORE_CTY, string IGNORE_CTY, ref int MAXCTY, out int NOCTY, StringBuilder CTYCOD, out int IREST)
        {
            GEOCIA(CRD_ARR,  ref NUM_CRD,  ref NUM_IGNORE_CTY,  IGNORE_CTY,  ref MAXCTY,  out NOCTY,  CTYCOD,  out IREST);
        }

        public void IdwmGEOCIW(ref int ITYPE, float[] CRD_ARR, ref int MAX_NUM_CRD, out int NUM_CRD, StringBuilder ION, out bool NOMORE)
        {
            GEOCIW(ref ITYPE, CRD_ARR, ref MAX_NUM_CRD, out NUM_CRD, ION, out NOMORE);
        }

        /// <summary>
        /// CTY and CTYCOD are both StringBuilders that are passed in and copied back, and KMCTY is
        /// pinned, so all three can hold new contents after the call.
        /// </summary>
        public void IdwmGEOCRDN(ref int LUNCCD, ref int SORDER, StringBuilder CTY, ref int IDIST, ref int MAXCTY, StringBuilder CTYCOD, int[] KMCTY, out int NOCTY, out int IREST)
        {
            GEOCRDN(ref LUNCCD,  ref SORDER,  CTY,  ref IDIST,  ref MAXCTY, CTYCOD,  KMCTY,  out NOCTY,  out IREST);
        }

        public void IdwmGEOCTYA(string CTY, StringBuilder ADM)
        {
            GEOCTYA(CTY, ADM);
        }

        /// <summary>
        /// CTYVEK is only read on this path because of the [In] on GEOCWI. The four bounds are
        /// produced by the call.
        /// </summary>
        public void IdwmGEOCWI(ref int NRCTY, StringBuilder CTYVEK, out float RLONLL, out float RLATLL, out float RLONUR, out float RLATUR)
        {
            GEOCWI(ref NRCTY,  CTYVEK,  out RLONLL,  out RLATLL,  out RLONUR,  out RLATUR);
        }

        public void IdwmGEODC1(ref float RLON, ref float RLAT, string CTY, ref float RRANGE, out float RDIST, out float RAZIM)
        {
            GEODC1(ref RLON, ref RLAT, CTY, ref RRANGE, out RDIST, out RAZIM);
        }

        public void IdwmGEODC9(ref float RLON, ref float RLAT, string CTY, ref float RRANGE, out float RDIST, out float RAZIM)
        {
            GEODC9(ref RLON, ref RLAT, CTY, ref RRANGE, out RDIST, out RAZIM);
        }

        /// <summary>
        /// IGCTYC goes in as an input-only string, while CTYCOD, RDIST and RAZIM receive the
        /// results.
        /// </summary>
        public void IdwmGEODCM1(ref float RLON, ref float RLAT, ref float RANGE, ref int IGCTY, string IGCTYC, ref int MAXCTY, out int NOCTY, float[] RDIST, float[] RAZIM, StringBuilder CTYCOD, out int IREST)
        {
            GEODCM1(ref RLON,  ref RLAT,  ref RANGE, ref IGCTY, IGCTYC, ref MAXCTY,  out NOCTY,  RDIST,  RAZIM,  CTYCOD,  out IREST);
        }

        public void IdwmGEODCW(ref float RLONLL, ref float RLATLL, ref float RLONUR, ref float RLATUR, ref float DENS, string CTY)
        {
            GEODCW(ref RLONLL, ref RLATLL, ref RLONUR, ref RLATUR, ref DENS, CTY);
        }

        public void IdwmGEODWD(ref float RLONLL, ref float RLATLL, ref float RLONUR, ref float RLATUR, ref float DENS, ref int NRCTY, string CTYVEK)
        {
            GEODWD(ref RLONLL,  ref RLATLL,  ref RLONUR,  ref RLATUR,  ref DENS,  ref NRCTY,  CTYVEK);
        }

        public void IdwmGEOEEL(ref float satlon, ref float rmese, ref int maxcty, out int lstcty, StringBuilder ctyv, out int irest)
        {
            GEOEEL(ref satlon, ref rmese, ref maxcty, out lstcty, ctyv, out irest);
        }

        /// <summary>
        /// NOMORE arrives through the 4-byte BOOL conversion declared on GEOLIW.
        /// </summary>
        public void IdwmGEOLIW(ref int ITYPE, float[] CRD_ARR, ref int MAX_NUM_CRD, out int LINE_ID, out int NUM_CRD, StringBuilder BCILR, out bool NOMORE)
        {
            GEOLIW( ref ITYPE, CRD_ARR,  ref MAX_NUM_CRD,  out LINE_ID,  out NUM_CRD,  BCILR, out NOMORE);
        }

        public void IdwmGEOMAP(ref int IVAL, float[] ARRAY, ref int IRANGE)
        {
            GEOMAP(ref IVAL, ARRAY, ref IRANGE);
        }

        public void IdwmGEOPLC(ref float rlon, ref float rlat, StringBuilder cty)
        {
            GEOPLC(ref rlon, ref rlat, cty);
        }

        public void IdwmGEOPLC2(ref float rlon, ref float rlat, StringBuilder cty)
        {
            GEOPLC2(ref rlon, ref rlat, cty);
        }

        public void IdwmGEOPRC3(ref float refPtLonRdn, ref float refPtLatRdn, ref float range, ref float azm, ref int maxcross, float[] crossvek, float[] dstvek, float[] prvek, out int kross, out int irest)
        {
            GEOPRC3(ref refPtLonRdn,  ref refPtLatRdn, ref range, ref azm, ref maxcross,  crossvek, dstvek, prvek,  out kross, out irest);
        }

        public void IdwmGEOPRM(ref int IVAL, float[] ARRAY, ref int IRANGE)
        {
            GEOPRM(ref IVAL, ARRAY, ref IRANGE);
        }

        /// <summary>
        /// NOMORE here likewise comes through the 4-byte BOOL conversion declared on GEOPRML.
        /// </summary>
        public void IdwmGEOPRML(ref int ITYPE, float[] WND, ref int MAX_NUM_CRD, float[] CRD_ARR, out int NUM_CRD, out int IREST, out bool NOMORE)
        {
            GEOPRML(ref ITYPE, WND, ref MAX_NUM_CRD, CRD_ARR, out NUM_CRD, out IREST, out NOMORE);
        }

        public void IdwmGEOPRMS(ref int zone, out int ierror)
        {
            GEOPRMS(ref zone, out ierror);
        }

        /// <summary>
        /// RPROB's length must cover every value the native routine writes, because the pinned
        /// array gives the native side no bound.
        /// </summary>
        public void IdwmGEOR837(ref float RLON, ref float RLAT, StringBuilder RAINZ, float[] RPROB)
        {
            GEOR837(ref RLON, ref RLAT, RAINZ, RPROB);
        }

        public void IdwmGEORGN(ref float rlong, ref float rlat, out int irgn)
        {
            GEORGN( ref rlong,  ref rlat, out irgn);
        }

        /// <summary>
        /// n is set by the native code, so its earlier value does not matter.
        /// </summary>
        public void IdwmIDWM(out int n)
        {
            IDWM(out n);
        }

        /// <summary>
        /// lun1 likewise comes only from the native side through out.
        /// </summary>
        public void IdwmWDBUNIT(out int lun1)
        {
            WDBUNIT(out lun1);
        }
    }
}
