/*
 * Wraps the native idwm32d.dll routines behind the IIdwmLibrary interface. Each private extern is
 * a P/Invoke declaration, and each public method is named Idwm plus an extern's name and forwards
 * its arguments to that extern unchanged. The class keeps no state of its own. Scalars travel by
 * address, numeric arrays are pinned and read or filled in place, and string and StringBuilder
 * arguments become ANSI character buffers. Any state or call order the routines depend on is held
 * inside the native library, not here.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace brivodex.br.sts
{
	// https://msdn.microsoft.com/en-us/library/aa984339%28v=vs.71%29.aspx
	class IdwmLibraryInSystem32Folder : IIdwmLibrary
	{
		/// <summary>
		/// The library is loaded from this relative path on the first call to any extern, not when
		/// the class is constructed. If the file or an entry point cannot be found, that first call
		/// throws DllNotFoundException or EntryPointNotFoundException.
		/// </summary>
		private const string DLL_NAME = @"system32\idwm32d.dll";

		/// <summary>
		/// No CharSet or CallingConvention is given, so the defaults apply to every declaration
		/// here: strings and StringBuilders marshal as ANSI, and the platform default calling
		/// convention is used. Scalars declared ref or out hand the native side an address, even
		/// when they are only inputs.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void IDWM(out Int32 n);
		[DllImport(DLL_NAME)]
		private static extern void WDBUNIT(out Int32 lun1);
		[DllImport(DLL_NAME)]
		private static extern void GEORGN(ref float rlong, ref float rlat, out Int32 irgn);
		/// <summary>
		/// The StringBuilder goes out as a writable ANSI buffer whose size is its Capacity, and the
		/// text is read back into the builder after the call. Callers must set a Capacity large
		/// enough for whatever the native routine writes.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOPLC([In] ref float rlon, [In] ref float rlat, StringBuilder cty);
		[DllImport(DLL_NAME)]
		private static extern void GEOPLC2([In] ref float rlon, [In] ref float rlat, StringBuilder cty);
		/// <summary>
		/// maxcty is passed alongside the ctyv buffer, but nothing here ties the builder's Capacity
		/// to maxcty. The caller has to size the two consistently.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOEEL([In] ref float satlon, [In] ref float rmese, [In] ref Int32 maxcty, out Int32 lstcty, StringBuilder ctyv, out Int32 irest);
		/// <summary>
		/// A double[] is blittable, so it is pinned and passed as a pointer. Native writes land
		/// directly in the caller's array.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void D_GEORDXX([In] ref Int32 itype, [In] [Out] double[] crdarr, [In] ref Int32 nr);
		[DllImport(DLL_NAME)]
		private static extern void D_GEOPDAP([In] ref Double RLON1, [In] ref Double RLAT1, [In] ref Double RDIST, [In] ref Double RAZIM, out Double RLON2, out Double RLAT2);
		/// <summary>
		/// A string marked LPStr is copied into a temporary ANSI buffer for the length of the call
		/// only. Unlike a StringBuilder, nothing the native side does to it reaches the caller, so
		/// these arguments are pure inputs.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEODWD([In] ref float RLONLL, [In] ref float RLATLL, [In] ref float RLONUR, [In] ref float RLATUR, [In] ref float DENS, [In] ref Int32 NRCTY, [In] [MarshalAs(UnmanagedType.LPStr)]string CTYVEK);
		[DllImport(DLL_NAME)]
		private static extern void GEODCW([In] ref float RLONLL, [In] ref float RLATLL, [In] ref float RLONUR, [In] ref float RLATUR, [In] ref float DENS, [In] [MarshalAs(UnmanagedType.LPStr)] string CTY);
		[DllImport(DLL_NAME)]
		private static extern void GEODC1([In] ref float RLON, [In] ref float RLAT, [In] [MarshalAs(UnmanagedType.LPStr)] string CTY, [In] ref float RRANGE, out float RDIST, out float RAZIM);
		[DllImport(DLL_NAME)]
		private static extern void GEODC9([In] ref float RLON, [In] ref float RLAT, [In] [MarshalAs(UnmanagedType.LPStr)] string CTY, [In] ref float RRANGE, out float RDIST, out float RAZIM);
		/// <summary>
		/// GEODCM1 returns results in three caller-owned buffers: RDIST, RAZIM and CTYCOD. All
		/// three must be allocated before the call with room for the MAXCTY value passed in, since
		/// the native side writes into them and reports how many it filled through NOCTY.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEODCM1([In] ref float RLON, [In] ref float RLAT, [In] ref float RANGE, [In] ref Int32 IGCTY, [In] [MarshalAs(UnmanagedType.LPStr)] string IGCTYC, [In] ref Int32 MAXCTY, out Int32 NOCTY, [In][Out] float[] RDIST, [In][Out] float[] RAZIM, StringBuilder CTYCOD, out Int32 IREST);
		/// <summary>
		/// NOMORE is an out bool. By default it is marshalled as a 4-byte Win32 BOOL, so any
		/// nonzero value the native side stores becomes true.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOLIW(ref Int32 ITYPE, [In] [Out] float[] CRD_ARR, ref Int32 MAX_NUM_CRD, out Int32 LINE_ID, out Int32 NUM_CRD, StringBuilder BCILR, out bool NOMORE);
		[DllImport(DLL_NAME)]
		private static extern void GEOCIW([In] ref Int32 ITYPE, [In] [Out] float[] CRD_ARR, [In] ref Int32 MAX_NUM_CRD, out Int32 NUM_CRD, StringBuilder ION, out bool NOMORE);
		[DllImport(DLL_NAME)]
		private static extern void D_GEOPPDA([In] ref Double rlon1, [In] ref Double rlat1, [In] ref Double rlon2, [In] ref Double rlat2, out Double rdist, out Double razim);
		[DllImport(DLL_NAME)]
		private static extern void D_GEODSTR([In] ref Double rlon1, [In] ref Double rlat1, [In] ref Double rlon2, [In] ref Double rlat2, out Double rdist);
		[DllImport(DLL_NAME)]
		private static extern void D_GEOAXP([In] ref Int32 IHOW, [In] ref Double DIST_MIN, [In] ref Int32 MAX_NUM_CRD, [In] [Out] double[] CRD_ARR, out Int32 NUM_CRD);
		/// <summary>
		/// CRDLN1 and CRDLN2 are marked [In] only, but as blittable arrays they are still pinned
		/// and passed directly rather than copied. CROSVEK is the buffer the native side writes
		/// into.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void D_GEOC2L([In] Double[] CRDLN1, [In] ref Int32 NRPNT1, [In] Double[] CRDLN2, [In] ref Int32 NRPNT2, [In] ref Int32 C180, [In] ref Int32 IEND, [In] [Out] Double[] CROSVEK, [In] ref Int32 MAXCROS, out Int32 CROSS, out Int32 IREST);
		[DllImport(DLL_NAME)]
		private static extern void GEOCWI([In] ref Int32 NRCTY, [In] StringBuilder CTYVEK, out float RLONLL, out float RLATLL, out float RLONUR, out float RLATUR);
		/// <summary>
		/// IPOSV2 is [Out] only, yet the marshaller passes the existing array and never creates
		/// one. The caller must allocate it at a usable size; a null array reaches the native side
		/// as a null pointer.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOC2LTD([In] Double[] CRDLN1, ref Int32 NRPNT1, [In] Double[] CRDLN2, ref Int32 NRPNT2, ref Int32 C180, ref Int32 IEND,[In] [Out] Double[] CROSVEK, ref Int32 MAXCROS, out Int32 CROSS, out Int32 IREST, [Out] Int32[] IPOSV2);
		[DllImport(DLL_NAME)]
		private static extern void GEOALC3([In] ref float RLON, [In] ref float RLAT, [In] ref float RRANGE, [In] ref float RAZIM, [In] ref Int32 IWC, [In] ref Int32 MAXCROS, [In] [Out] float[] CROSVEK, [In] [Out] float[] RDIST, [Out] StringBuilder CTYVEK, out Int32 CROSS, out Int32 IREST);
		// Returns 0 for false, not 0 for true..
		[DllImport(DLL_NAME)]
		private static extern bool D_GEOPIA2([In] Double[] POINT, [In] Double[] CRD_ARR, [In] ref Int32 NUM_CRD);
		/// <summary>
		/// Declared like D_GEOPIA2, so its integer result is read the same way as a 4-byte BOOL.
		/// POINT and CRD_ARR are pinned inputs, and NUM_CRD is passed by address.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern bool D_GEOPIA2M([In] Double[] POINT, [In] Double[] CRD_ARR, [In] ref Int32 NUM_CRD);
		[DllImport(DLL_NAME)]
		private static extern void GEOCIA([In] float[] CRD_ARR, [In] ref Int32 NUM_CRD, [In] ref Int32 NUM_IGNORE_CTY, [In] [MarshalAs(UnmanagedType.LPStr)] string IGNORE_CTY, [In] ref Int32 MAXCTY, out Int32 NOCTY, StringBuilder CTYCOD, out Int32 IREST);
		[DllImport(DLL_NAME)]
		private static extern void GEOCTYA([In] [MarshalAs(UnmanagedType.LPStr)] string CTY, StringBuilder ADM);
		[DllImport(DLL_NAME)]
		private static extern void D_GEOWND([In] Double[] CRD_ARR, [In] ref Int32 NUM_CRD, [In] [Out] Double[] WND);
		[DllImport(DLL_NAME)]
		private static extern void D_GEODTA3([In] ref Double RLON, [In] ref Double RLAT, [In] Double[] WND, [In] ref Int32 NUM_CRD, [In] Double[] CRD_ARR, out Double RLONNR, out Double RLATNR, out Double RDIST, out Double RAZIM);
		[DllImport(DLL_NAME)]
		private static extern void GEOPRMS(ref Int32 zone, out Int32 ierror);
		[DllImport(DLL_NAME)]
		private static extern void GEOPRML(ref Int32 ITYPE, [In] float[] WND, ref Int32 MAX_NUM_CRD, [In] [Out] float[] CRD_ARR, out Int32 NUM_CRD, out Int32 IREST, out bool NOMORE);
		/// <summary>
		/// CROSVEK and IPOSV are [Out] arrays that the caller allocates. MAXCROS is passed in so
		/// the native side has a bound, and CROSS and IREST come back as plain integers.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void D_GEOCGLCO([In] ref Double RLON, [In] ref Double RLAT, [In] ref Double RDIST, [In] ref Double RAZIM, [In] Double[] CRDLN, [In] ref Int32 NUMPNT, [In] ref Int32 MAXCROS, [Out] Double[] CROSVEK, out Int32 CROSS, out Int32 IREST, [Out] Int32[] IPOSV);
		[DllImport(DLL_NAME)]
		private static extern void GEOMAP(ref Int32 IVAL, [In] float[] ARRAY, ref Int32 IRANGE);
		[DllImport(DLL_NAME)]
		private static extern void GEOPRM(ref Int32 IVAL, [In] float[] ARRAY, ref Int32 IRANGE);
		[DllImport(DLL_NAME)]
		private static extern void GE75NZ([In] ref float rlon, [In] ref float rlat, out Int32 INZ);
		/// <summary>
		/// Both CTY and CTYCOD are StringBuilders, so both are passed as writable buffers. Whatever
		/// the native code leaves in CTY replaces the builder's contents after the call.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOCRDN(ref Int32 LUNCCD, ref Int32 SORDER, StringBuilder CTY, ref Int32 IDIST, ref Int32 MAXCTY, StringBuilder CTYCOD, [In][Out] Int32[] KMCTY, out Int32 NOCTY, out Int32 IREST);
		[DllImport(DLL_NAME)]
		private static extern void GEOCCDI(out Int32 UNR);
		/// <summary>
		/// CTY1 and CTY2 are writable buffers as well, so their text after the call is whatever the
		/// native side left there.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOCCD(StringBuilder CTY1, StringBuilder CTY2, out float LON1, out float LAT1, out float LON2, out float LAT2, out Int32 KM);
		/// <summary>
		/// crossvek, dstvek and prvek are three separate caller-allocated output arrays. maxcross
		/// is passed next to them, so all three need capacity for at least that many entries as the
		/// native routine expects them.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOPRC3([In] ref float refPtLonRdn, [In] ref float refPtLatRdn, [In] ref float range, [In] ref float azm, [In] ref Int32 maxcross, [Out] float[] crossvek, [Out] float[] dstvek, [Out] float[] prvek, out Int32 kross, out Int32 irest);
		/// <summary>
		/// RAINZ is a writable ANSI buffer and RPROB is a pinned float array. Both must be
		/// allocated by the caller before the call.
		/// </summary>
		[DllImport(DLL_NAME)]
		private static extern void GEOR837([In] ref float RLON, [In] ref float RLAT, StringBuilder RAINZ, [In] [Out] float[] RPROB);


		#region IIdwmLibrary Members

		/// <summary>
		/// Every wrapper below passes its ref and out arguments straight through. Values the native
		/// routine writes into ref parameters, even ones meant only as inputs, reach the caller's
		/// variables. Nothing is validated, copied or caught here, so native failures surface
		/// directly to the caller.
		/// </summary>
		public void IdwmD_GEOAXP(ref Int32 IHOW, ref Double DIST_MIN, ref Int32 MAX_NUM_CRD, double[] CRD_ARR, out Int32 NUM_CRD)
		{
			D_GEOAXP(ref IHOW, ref DIST_MIN, ref MAX_NUM_CRD, CRD_ARR, out NUM_CRD);
		}

		public void IdwmD_GEOC2L(double[] CRDLN1, ref Int32 NRPNT1, double[] CRDLN2, ref Int32 NRPNT2, ref Int32 C180, ref Int32 IEND, double[] CROSVEK, ref Int32 MAXCROS, out Int32 CROSS, out Int32 IREST)
		{
			D_GEOC2L(CRDLN1, ref NRPNT1, CRDLN2, ref NRPNT2, ref C180, ref IEND, CROSVEK, ref MAXCROS, out CROSS, out IREST);
		}

		public void IdwmD_GEOCGLCO(ref double RLON, ref double RLAT, ref double RDIST, ref double RAZIM, double[] CRDLN, ref Int32 NUMPNT, ref Int32 MAXCROS, double[] CROSVEK, out Int32 CROSS, out Int32 IREST, int[] IPOSV)
		{
			D_GEOCGLCO(ref RLON, ref RLAT, ref RDIST, ref RAZIM, CRDLN, ref NUMPNT, ref MAXCROS, CROSVEK, out CROSS, out IREST, IPOSV);
		}

		public void IdwmD_GEODSTR(ref double rlon1, ref double rlat1, ref double rlon2, ref double rlat2, out double rdist)
		{
			D_GEODSTR(ref rlon1, ref rlat1, ref rlon2, ref rlat2, out rdist);
		}

		public void IdwmD_GEODTA3(ref double RLON, ref double RLAT, double[] WND, ref Int32 NUM_CRD, double[] CRD_ARR, out double RLONNR, out double RLATNR, out double RDIST, out double RAZIM)
		{
			D_GEODTA3(ref RLON, ref RLAT, WND, ref NUM_CRD, CRD_ARR, out RLONNR, out RLATNR, out RDIST, out RAZIM);
		}

		public void IdwmD_GEOPDAP(ref double RLON1, ref double RLAT1, ref double RDIST, ref double RAZIM, out double RLON2, out double RLAT2)
		{
			D_GEOPDAP(ref RLON1, ref RLAT1, ref RDIST, ref RAZIM, out RLON2, out RLAT2);
		}

		/// <summary>
		/// The bool returned is the native BOOL after default marshalling, with the mapping noted
		/// at the D_GEOPIA2 declaration.
		/// </summary>
		public bool IdwmD_GEOPIA2(double[] POINT, double[] CRD_ARR, ref Int32 NUM_CRD)
		{
			return D_GEOPIA2(POINT, CRD_ARR, ref NUM_CRD);
		}

		public bool IdwmD_GEOPIA2M(double[] POINT, double[] CRD_ARR, ref Int32 NUM_CRD)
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

		public void IdwmD_GEOWND(double[] CRD_ARR, ref Int32 NUM_CRD, double[] WND)
		{
			D_GEOWND(CRD_ARR, ref NUM_CRD, WND);
		}

		public void IdwmGE75NZ(ref float rlon, ref float rlat, out Int32 INZ)
		{
			GE75NZ(ref rlon, ref rlat, out INZ);
		}

		public void IdwmGEOALC3(ref float RLON, ref float RLAT, ref float RRANGE, ref float RAZIM, ref int IWC, ref int MAXCROS, float[] CROSVEK, float[] RDIST, StringBuilder CTYVEK, out int CROSS, out int IREST)
		{
			GEOALC3(ref RLON, ref RLAT, ref RRANGE, ref RAZIM, ref IWC, ref MAXCROS, CROSVEK, RDIST, CTYVEK, out CROSS, out IREST);
		}

		/// <summary>
		/// CRDLN1 and CRDLN2 are declared Double[] while CROSVEK is double[]; both spellings name
		/// the same type.
		/// </summary>
		public void IdwmGEOC2LTD(Double[] CRDLN1, ref Int32 NRPNT1, Double[] CRDLN2, ref Int32 NRPNT2, ref Int32 C180, ref Int32 IEND, double[] CROSVEK, ref Int32 MAXCROS, out Int32 CROSS, out Int32 IREST, int[] IPOSV2)
		{
			GEOC2LTD(CRDLN1, ref NRPNT1, CRDLN2, ref NRPNT2, ref C180, ref IEND, CROSVEK, ref MAXCROS, out CROSS, out IREST, IPOSV2);
		}

		/// <summary>
		/// CTY1 and CTY2 are handed on as the same builder objects, so any text the native routine
		/// writes shows up in the caller's builders.
		/// </summary>
		public void IdwmGEOCCD(StringBuilder CTY1, StringBuilder CTY2, out float LON1, out float LAT1, out float LON2, out float LAT2, out int KM)
		{
			GEOCCD(CTY1, CTY2, out LON1, out LAT1, out LON2, out LAT2, out KM);
		}

		public void IdwmGEOCCDI(out int UNR)
		{
			GEOCCDI(out UNR);
		}

		/// <summary>
		/// IGNORE_CTY is forwarded as a plain string and becomes a temporary ANSI copy. A null
		/// string reaches the native side as a null pointer.
		/// </summary>
		public void IdwmGEOCIA(float[] CRD_ARR, ref int NUM_CRD, ref int NUM_IGNORE_CTY, string IGNORE_CTY, ref int MAXCTY, out int NOCTY, StringBuilder CTYCOD, out int IREST)
		{
			GEOCIA(CRD_ARR, ref NUM_CRD, ref NUM_IGNORE_CTY, IGNORE_CTY, ref MAXCTY, out NOCTY, CTYCOD, out IREST);
		}

		public void IdwmGEOCIW(ref int ITYPE, float[] CRD_ARR, ref int MAX_NUM_CRD, out int NUM_CRD, StringBuilder ION, out bool NOMORE)
		{
			GEOCIW(ref ITYPE, CRD_ARR, ref MAX_NUM_CRD, out NUM_CRD, ION, out NOMORE);
		}

		public void IdwmGEOCRDN(ref int LUNCCD, ref int SORDER, StringBuilder CTY, ref int IDIST, ref int MAXCTY, StringBuilder CTYCOD, int[] KMCTY, out int NOCTY, out int IREST)
		{
			GEOCRDN(ref LUNCCD, ref SORDER, CTY, ref IDIST, ref MAXCTY, CTYCOD, KMCTY, out NOCTY, out IREST);
		}

		public void IdwmGEOCTYA(string CTY, StringBuilder ADM)
		{
			GEOCTYA(CTY, ADM);
		}

		/// <summary>
		/// CTYVEK is a StringBuilder here, although the matching GEODWD input is a string. This
		/// buffer is passed writable, so its contents may change.
		/// </summary>
		public void IdwmGEOCWI(ref Int32 NRCTY, StringBuilder CTYVEK, out float RLONLL, out float RLATLL, out float RLONUR, out float RLATUR)
		{
			GEOCWI(ref NRCTY, CTYVEK, out RLONLL, out RLATLL, out RLONUR, out RLATUR);
		}

		public void IdwmGEODC1(ref float RLON, ref float RLAT, string CTY, ref float RRANGE, out float RDIST, out float RAZIM)
		{
			GEODC1(ref RLON, ref RLAT, CTY, ref RRANGE, out RDIST, out RAZIM);
		}

		public void IdwmGEODC9(ref float RLON, ref float RLAT, string CTY, ref float RRANGE, out float RDIST, out float RAZIM)
		{
			GEODC9(ref RLON, ref RLAT, CTY, ref RRANGE, out RDIST, out RAZIM);
		}

		public void IdwmGEODCM1(ref float RLON, ref float RLAT, ref float RANGE, ref int IGCTY, string IGCTYC, ref int MAXCTY, out int NOCTY, float[] RDIST, float[] RAZIM, StringBuilder CTYCOD, out int IREST)
		{
			GEODCM1(ref RLON, ref RLAT, ref RANGE, ref IGCTY, IGCTYC, ref MAXCTY, out NOCTY, RDIST, RAZIM, CTYCOD, out IREST);
		}

		public void IdwmGEODCW(ref float RLONLL, ref float RLATLL, ref float RLONUR, ref float RLATUR, ref float DENS, string CTY)
		{
			GEODCW(ref RLONLL, ref RLATLL, ref RLONUR, ref RLATUR, ref DENS, CTY);
		}

		public void IdwmGEODWD(ref float RLONLL, ref float RLATLL, ref float RLONUR, ref float RLATUR, ref float DENS, ref Int32 NRCTY, string CTYVEK)
		{
			GEODWD(ref RLONLL, ref RLATLL, ref RLONUR, ref RLATUR, ref DENS, ref NRCTY, CTYVEK);
		}

		/// <summary>
		/// Single and float are the same type, so the mixed spellings across these wrappers make no
		/// difference to marshalling.
		/// </summary>
		public void IdwmGEOEEL(ref Single satlon, ref Single rmese, ref Int32 maxcty, 
			out int lstcty, 
			StringBuilder ctyv, 
			out int irest)
		{
			GEOEEL(ref satlon, ref rmese, ref maxcty, out lstcty, ctyv, out irest);
		}

		public void IdwmGEOLIW(ref int ITYPE, 
			float[] CRD_ARR, 
			ref int MAX_NUM_CRD, out int LINE_ID, out int NUM_CRD, 
			StringBuilder BCILR, 
			out bool NOMORE)
		{
			GEOLIW(ref ITYPE, CRD_ARR, ref MAX_NUM_CRD, out LINE_ID, out NUM_CRD, BCILR, out NOMORE);
		}

		public void IdwmGEOMAP(ref int IVAL, 
			float[] ARRAY, 
			ref int IRANGE)
		{
			GEOMAP(ref IVAL, ARRAY, ref IRANGE);
		}

		public void IdwmGEOPLC(ref Single rlon, ref Single rlat, StringBuilder cty)
		{
			GEOPLC(ref rlon, ref rlat, cty);
		}

		public void IdwmGEOPLC2(ref float rlon, ref float rlat, StringBuilder cty)
		{
			GEOPLC2(ref rlon, ref rlat, cty);
		}

		/// <summary>
		/// The three arrays are forwarded as references, not copies. The caller sees the native
		/// writes in its own crossvek, dstvek and prvek after the call returns.
		/// </summary>
		public void IdwmGEOPRC3(ref Single refPtLonRdn, ref Single refPtLatRdn, 
			ref Single range, ref Single azm, 
			ref Int32 maxcross, float[] crossvek, float[] dstvek, 
			float[] prvek, 
			out int kross, out int irest)
		{
			GEOPRC3(ref refPtLonRdn, ref refPtLatRdn, ref range, ref azm, ref maxcross, crossvek, dstvek, prvek, out kross, out irest);
		}

		public void IdwmGEOPRM(ref int IVAL, 
			float[] ARRAY, 
			ref int IRANGE)
		{
			GEOPRM(ref IVAL, ARRAY, ref IRANGE);
		}

		public void IdwmGEOPRML(ref Int32 ITYPE, 
			float[] WND, ref Int32 MAX_NUM_CRD, 
			float[] CRD_ARR, 
			out Int32 NUM_CRD, out Int32 IREST, out bool NOMORE)
		{
			GEOPRML(ref ITYPE, WND, ref MAX_NUM_CRD, CRD_ARR, out NUM_CRD, out IREST, out NOMORE);
		}

		public void IdwmGEOPRMS(ref int zone, out int ierror)
		{
			GEOPRMS(ref zone, out ierror);
		}

		/// <summary>
		/// RPROB keeps the caller's allocation. If the array is shorter than what the native
		/// routine writes, the managed runtime cannot detect it.
		/// </summary>
		public void IdwmGEOR837(ref Single RLON, ref Single RLAT, StringBuilder RAINZ, 
			float[] RPROB)
		{
			GEOR837(ref RLON, ref RLAT, RAINZ, RPROB);
		}

		public void IdwmGEORGN(ref float rlong, ref float rlat, out int irgn)
		{
			GEORGN(ref rlong, ref rlat, out irgn);
		}

		/// <summary>
		/// n comes back only through the out parameter; the wrapper adds no check on its value.
		/// </summary>
		public void IdwmIDWM(out int n)
		{
			IDWM(out n);
		}

		/// <summary>
		/// lun1 is returned as reported by the native side, unchanged.
		/// </summary>
		public void IdwmWDBUNIT(out int lun1)
		{
			WDBUNIT(out lun1);
		}

		#endregion
	}
}
