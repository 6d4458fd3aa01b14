Imports System.Math
Imports ZendaDor.CoordSystem

Partial Public Class TLEModel

    ''' <summary>
    ''' The SGP4/SDP4 orbit model for two-line element sets, written from the published model
    ''' description (Spacetrack Report #3, 1980, as revisited by Vallado, Crawford, Hujsak and
    ''' Kelso, 2006), with the WGS-72 constants the element sets are fitted with. Near-Earth
    ''' orbits (period under 225 minutes) use SGP4; deep-space orbits add the lunar-solar terms
    ''' and the 12-hour and 24-hour resonance terms (SDP4). Positions are TEME, in km and km/s.
    ''' </summary>
    <Serializable> Friend NotInheritable Class Sgp4

        ''' <summary>
        ''' Distances inside the model are in Earth radii of this size; Propagate multiplies by RE
        ''' only when it writes r, and turns Earth radii per minute into km/s with RE·XKE/60.
        ''' </summary>
        Public Const RE As Double = 6378.135                  'km, WGS-72
        Private Const MU As Double = 398600.8                 'km3/s2, WGS-72
        Private Const J2 As Double = 0.001082616
        Private Const J3 As Double = -0.00000253881
        Private Const J4 As Double = -0.00000165597
        Private Const J3OJ2 As Double = J3 / J2
        Private Const X2O3 As Double = 2.0 / 3.0
        Private Const TWOPI As Double = 2.0 * PI
        ''' <summary>
        ''' XKE is sqrt(MU/RE³) moved from per second to per minute. With mean motion in rad/min,
        ''' (XKE/n)^(2/3) gives the semi-major axis directly in Earth radii, which the constructor
        ''' and Propagate both rely on.
        ''' </summary>
        Public Shared ReadOnly XKE As Double = 60.0 / Sqrt(RE * RE * RE / MU)

        'Elements at epoch (radians, rad/min).
        Private ecco, inclo, nodeo, argpo, mo, bstar, no As Double
        ''' <summary>
        ''' isimp selects the shorter drag model. It is set for perigees below 220 km altitude and
        ''' always for deep-space orbits; d2, d3, d4 and t3cof to t5cof then stay zero and Propagate
        ''' skips their terms.
        ''' </summary>
        Private isimp As Boolean, deep As Boolean

        'Near-Earth constants.
        Private aycof, con41, cc1, cc4, cc5, d2, d3, d4, delmo, eta, argpdot, omgcof, sinmao,
            t2cof, t3cof, t4cof, t5cof, x1mth2, x7thm1, mdot, nodedot, xlcof, xmcof, nodecf As Double

        'Deep-space constants.
        Private irez As Integer
        ''' <summary>
        ''' Apart from gsto, which the constructor sets for every orbit, these coefficients are
        ''' written only by InitDeepSpace and read only by DeepSpaceSecular and DeepSpacePeriodics.
        ''' For near-Earth orbits they stay zero.
        ''' </summary>
        Private d2201, d2211, d3210, d3222, d4410, d4422, d5220, d5232, d5421, d5433,
            dedt, del1, del2, del3, didt, dmdt, dnodt, domdt, e3, ee2, peo, pgho, pho, pinco, plo,
            se2, se3, sgh2, sgh3, sgh4, sh2, sh3, si2, si3, sl2, sl3, sl4, gsto, xfact,
            xgh2, xgh3, xgh4, xh2, xh3, xi2, xi3, xl2, xl3, xl4, xlamo, zmol, zmos As Double
        ''' <summary>
        ''' Resonance integrator state kept between Propagate calls. Because it is NonSerialized it
        ''' comes back as zero after deserialization, and a zero atimeLast makes DeepSpaceSecular
        ''' restart the integration from epoch.
        ''' </summary>
        <NonSerialized> Private atimeLast, xniLast, xliLast As Double

        ''' <summary>Initialises the model. julianEpoch is the epoch as a Julian date (UT1).</summary>
        Public Sub New(julianEpoch As Double, eccentricity As Double, inclination As Double, node As Double,
                       argPerigee As Double, meanAnomaly As Double, meanMotion As Double, bstarDrag As Double)
            ' Angles are expected in radians and meanMotion in rad/min, as stated by the class's
            ' unit comment and by the use of XKE below.
            ecco = eccentricity : inclo = inclination : nodeo = node : argpo = argPerigee
            mo = meanAnomaly : bstar = bstarDrag
            Dim epoch As Double = julianEpoch - 2433281.5   'days from 1950 Jan 0.0

            'Recover the original mean motion and semi-major axis from the Kozai mean motion.
            Dim eccsq As Double = ecco * ecco
            Dim omeosq As Double = 1.0 - eccsq
            Dim rteosq As Double = Sqrt(omeosq)
            Dim cosio As Double = Cos(inclo)
            Dim cosio2 As Double = cosio * cosio
            ' ak is a first estimate of the semi-major axis in Earth radii. d1 is the J2 factor
            ' that converts it, and it is zero when 3cos²i equals 1.
            Dim ak As Double = (XKE / meanMotion) ^ X2O3
            Dim d1 As Double = 0.75 * J2 * (3.0 * cosio2 - 1.0) / (rteosq * omeosq)
            ' del is computed from ak, refined once through adel, and then divided out of the mean
            ' motion. Example: for a circular equatorial orbit with ak about 1.06, d1 = 0.75·J2·2
            ' ≈ 0.00162 and del ≈ 0.00145, so no comes out about 0.14% below meanMotion.
            Dim del As Double = d1 / (ak * ak)
            Dim adel As Double = ak * (1.0 - del * del - del * (1.0 / 3.0 + 134.0 * del * del / 81.0))
            del = d1 / (adel * adel)
            no = meanMotion / (1.0 + del)
            ' ao, the semi-major axis that matches the recovered mean motion, feeds every drag and
            ' secular coefficient below.
            Dim ao As Double = (XKE / no) ^ X2O3
            Dim sinio As Double = Sin(inclo)
            Dim po As Double = ao * omeosq
            Dim con42 As Double = 1.0 - 5.0 * cosio2
            ' con41 reduces to 3cos²i − 1. Propagate's deep branch recomputes the same expression
            ' as c41 from the perturbed inclination, so the two forms must stay equal.
            con41 = -con42 - cosio2 - cosio2
            Dim posq As Double = po * po
            Dim rp As Double = ao * (1.0 - ecco)
            gsto = Frames.Gmst(epoch + 2433281.5)

            'Drag and secular coefficients.
            Dim ss As Double = 78.0 / RE + 1.0
            Dim qzms2t As Double = ((120.0 - 78.0) / RE) ^ 4
            isimp = rp < 220.0 / RE + 1.0
            Dim sfour As Double = ss
            Dim qzms24 As Double = qzms2t
            ' perige is the perigee altitude in km. Example: perige 120 gives sfour = 42, qzms24 =
            ' (78/RE)^4, and sfour becomes 1 + 42/RE. Below 98 km, sfour is held at 20 before the
            ' same two steps.
            Dim perige As Double = (rp - 1.0) * RE
            If perige < 156.0 Then
                sfour = perige - 78.0
                If perige < 98.0 Then sfour = 20.0
                qzms24 = ((120.0 - sfour) / RE) ^ 4
                sfour = sfour / RE + 1.0
            End If
            Dim pinvsq As Double = 1.0 / posq
            Dim tsi As Double = 1.0 / (ao - sfour)
            eta = ao * ecco * tsi
            Dim etasq As Double = eta * eta
            Dim eeta As Double = ecco * eta
            ' Abs keeps psisq positive, so the 3.5 power on the next lines stays defined even when
            ' eta exceeds 1.
            Dim psisq As Double = Abs(1.0 - etasq)
            Dim coef As Double = qzms24 * tsi ^ 4
            Dim coef1 As Double = coef / psisq ^ 3.5
            Dim cc2 As Double = coef1 * no * (ao * (1.0 + 1.5 * etasq + eeta * (4.0 + etasq)) +
                0.375 * J2 * tsi / psisq * con41 * (8.0 + 3.0 * etasq * (8.0 + etasq)))
            ' cc1 scales with bstar. With bstar zero, cc1, omgcof, xmcof, nodecf and d2 to t5cof
            ' all vanish, and so do the bstar products in Propagate, leaving only the J2, J3 and
            ' J4 secular motion.
            cc1 = bstar * cc2
            Dim cc3 As Double = 0
            ' cc3 here and xmcof at 113 are formed only when e exceeds 1e-4, because both divide
            ' by the eccentricity. Nearly circular orbits keep them at zero, which drops those two
            ' drag terms.
            If ecco > 0.0001 Then cc3 = -2.0 * coef * tsi * J3OJ2 * no * sinio / ecco
            x1mth2 = 1.0 - cosio2
            cc4 = 2.0 * no * coef1 * ao * omeosq * (eta * (2.0 + 0.5 * etasq) + ecco * (0.5 + 2.0 * etasq) -
                J2 * tsi / (ao * psisq) * (-3.0 * con41 * (1.0 - 2.0 * eeta + etasq * (1.5 - 0.5 * eeta)) +
                0.75 * x1mth2 * (2.0 * etasq - eeta * (1.0 + etasq)) * Cos(2.0 * argpo)))
            cc5 = 2.0 * coef1 * ao * omeosq * (1.0 + 2.75 * (etasq + eeta) + eeta * etasq)
            Dim cosio4 As Double = cosio2 * cosio2
            Dim temp1 As Double = 1.5 * J2 * pinvsq * no
            Dim temp2 As Double = 0.5 * temp1 * J2 * pinvsq
            Dim temp3 As Double = -0.46875 * J4 * pinvsq * pinvsq * no
            ' mdot, argpdot and nodedot are secular rates in rad/min built from J2 (temp1), J2
            ' squared (temp2) and J4 (temp3). Propagate multiplies them by t, and InitDeepSpace
            ' reads mdot and nodedot through xpidot and xfact.
            mdot = no + 0.5 * temp1 * rteosq * con41 + 0.0625 * temp2 * rteosq * (13.0 - 78.0 * cosio2 + 137.0 * cosio4)
            argpdot = -0.5 * temp1 * con42 + 0.0625 * temp2 * (7.0 - 114.0 * cosio2 + 395.0 * cosio4) +
                temp3 * (3.0 - 36.0 * cosio2 + 49.0 * cosio4)
            Dim xhdot1 As Double = -temp1 * cosio
            nodedot = xhdot1 + (0.5 * temp2 * (4.0 - 19.0 * cosio2) + 2.0 * temp3 * (3.0 - 7.0 * cosio2)) * cosio
            Dim xpidot As Double = argpdot + nodedot
            omgcof = bstar * cc3 * Cos(argpo)
            xmcof = 0
            If ecco > 0.0001 Then xmcof = -X2O3 * coef * bstar / eeta
            ' nodecf multiplies t² in Propagate, giving the node a drag-driven quadratic drift.
            nodecf = 3.5 * omeosq * xhdot1 * cc1
            t2cof = 1.5 * cc1
            xlcof = LCof(sinio, cosio)
            aycof = -0.5 * J3OJ2 * sinio
            ' delmo and sinmao are the epoch values of the terms Propagate subtracts at 402 and
            ' 408, so both drag corrections are zero at t = 0.
            delmo = (1.0 + eta * Cos(mo)) ^ 3
            sinmao = Sin(mo)
            x7thm1 = 7.0 * cosio2 - 1.0

            ' TWOPI/no is the period in minutes. Example: no = 0.0437 rad/min gives about 143.8
            ' minutes and stays near-Earth, while no = 0.004375 gives about 1436 minutes and takes
            ' the deep-space path.
            If TWOPI / no >= 225.0 Then
                deep = True
                isimp = True
                ' This call must come after mdot, nodedot and gsto are set, because InitDeepSpace
                ' reads all three.
                InitDeepSpace(epoch, eccsq, xpidot)
            End If

            ' These higher drag coefficients depend on cc1, ao and sfour from above. For
            ' simplified or deep orbits they stay zero, which matches Propagate skipping the same
            ' terms.
            If Not isimp Then
                Dim cc1sq As Double = cc1 * cc1
                d2 = 4.0 * ao * tsi * cc1sq
                Dim temp As Double = d2 * tsi * cc1 / 3.0
                d3 = (17.0 * ao + sfour) * temp
                d4 = 0.5 * temp * ao * tsi * (221.0 * ao + 31.0 * sfour) * cc1
                t3cof = d2 + 2.0 * cc1sq
                t4cof = 0.25 * (3.0 * d3 + cc1 * (12.0 * d2 + 10.0 * cc1sq))
                t5cof = 0.2 * (3.0 * d4 + 12.0 * cc1 * d3 + 6.0 * d2 * d2 + 15.0 * cc1sq * (2.0 * d2 + cc1sq))
            End If
        End Sub

        ''' <summary>
        ''' The 1 + cos i denominator vanishes at an inclination of exactly 180°. Within 1.5e-12 of
        ''' that, the divisor is replaced by the threshold, so the coefficient stays finite.
        ''' Propagate also calls this with the perturbed inclination.
        ''' </summary>
        Private Shared Function LCof(sini As Double, cosi As Double) As Double
            If Abs(cosi + 1.0) > 0.0000000000015 Then
                Return -0.25 * J3OJ2 * sini * (3.0 + 5.0 * cosi) / (1.0 + cosi)
            Else
                Return -0.25 * J3OJ2 * sini * (3.0 + 5.0 * cosi) / 0.0000000000015
            End If
        End Function

        ''' <summary>The lunar and solar terms (dscom) and the deep-space secular and resonance set-up (dsinit).</summary>
        Private Sub InitDeepSpace(epoch As Double, eccsq As Double, xpidot As Double)
            Const zes As Double = 0.01675, zel As Double = 0.0549, c1ss As Double = 0.0000029864797,
                c1l As Double = 0.00000047968065, zsinis As Double = 0.39785416, zcosis As Double = 0.91744867,
                zcosgs As Double = 0.1945905, zsings As Double = -0.98088458, znl As Double = 0.00015835218,
                zns As Double = 0.0000119459

            ' The node, perigee and inclination at epoch feed both the solar and the lunar pass.
            ' Only the third body's orientation changes between the two passes.
            Dim snodm As Double = Sin(nodeo), cnodm As Double = Cos(nodeo)
            Dim sinomm As Double = Sin(argpo), cosomm As Double = Cos(argpo)
            Dim sinim As Double = Sin(inclo), cosim As Double = Cos(inclo)
            Dim emsq As Double = ecco * ecco
            Dim betasq As Double = 1.0 - emsq
            Dim rtemsq As Double = Sqrt(betasq)
            ' day is the epoch day count moved by a fixed offset. Every lunar and solar angle
            ' below is linear in it.
            Dim day As Double = epoch + 18261.5
            ' VB's Mod on Double keeps the sign of the dividend, so xnodce lies in (−2π, 2π) and
            ' may be negative. The sines and cosines taken from it are unaffected.
            Dim xnodce As Double = (4.523602 - 0.00092422029 * day) Mod TWOPI
            Dim stem As Double = Sin(xnodce), ctem As Double = Cos(xnodce)
            Dim zcosil As Double = 0.91375164 - 0.03568096 * ctem
            ' zcosil stays between about 0.878 and 0.950, so zsinil is never zero and the
            ' divisions on 166 and 169 are always defined.
            Dim zsinil As Double = Sqrt(1.0 - zcosil * zcosil)
            Dim zsinhl As Double = 0.089683511 * stem / zsinil
            Dim zcoshl As Double = Sqrt(1.0 - zsinhl * zsinhl)
            Dim gam As Double = 5.8351514 + 0.001944368 * day
            Dim zx As Double = zsinis * stem / zsinil
            Dim zy As Double = zcoshl * ctem + zcosis * zsinhl * stem
            ' Atan2 resolves the quadrant of the angle that is added to gam. zcosgl and zsingl
            ' then feed the lunar pass.
            zx = Atan2(zx, zy)
            zx = gam + zx - xnodce
            Dim zcosgl As Double = Cos(zx), zsingl As Double = Sin(zx)

            Dim zcosg As Double = zcosgs, zsing As Double = zsings, zcosi As Double = zcosis, zsini As Double = zsinis
            Dim zcosh As Double = cnodm, zsinh As Double = snodm, cc As Double = c1ss
            Dim xnoi As Double = 1.0 / no
            'Index 0 holds the solar terms, index 1 the lunar terms.
            Dim s1(1), s2(1), s3(1), s4(1), s5(1), z1(1), z3(1), z11(1), z12(1), z13(1), z21(1), z22(1), z23(1), z31(1), z32(1), z33(1), sz2(1), sz1(1) As Double
            Dim s6(1), s7(1), z2(1) As Double
            For k As Integer = 0 To 1
                ' a1 to a10 combine the third body's orientation (the zcosg, zcosi and zcosh
                ' values) with the satellite's inclination. x1 to x8 then rotate those products by
                ' the satellite's argument of perigee.
                Dim a1 As Double = zcosg * zcosh + zsing * zcosi * zsinh
                Dim a3 As Double = -zsing * zcosh + zcosg * zcosi * zsinh
                Dim a7 As Double = -zcosg * zsinh + zsing * zcosi * zcosh
                Dim a8 As Double = zsing * zsini
                Dim a9 As Double = zsing * zsinh + zcosg * zcosi * zcosh
                Dim a10 As Double = zcosg * zsini
                Dim a2 As Double = cosim * a7 + sinim * a8
                Dim a4 As Double = cosim * a9 + sinim * a10
                Dim a5 As Double = -sinim * a7 + cosim * a8
                Dim a6 As Double = -sinim * a9 + cosim * a10
                Dim x1 As Double = a1 * cosomm + a2 * sinomm
                Dim x2 As Double = a3 * cosomm + a4 * sinomm
                Dim x3 As Double = -a1 * sinomm + a2 * cosomm
                Dim x4 As Double = -a3 * sinomm + a4 * cosomm
                Dim x5 As Double = a5 * sinomm
                Dim x6 As Double = a6 * sinomm
                Dim x7 As Double = a5 * cosomm
                Dim x8 As Double = a6 * cosomm
                z31(k) = 12.0 * x1 * x1 - 3.0 * x3 * x3
                z32(k) = 24.0 * x1 * x2 - 6.0 * x3 * x4
                z33(k) = 12.0 * x2 * x2 - 3.0 * x4 * x4
                z1(k) = 3.0 * (a1 * a1 + a2 * a2) + z31(k) * emsq
                z2(k) = 6.0 * (a1 * a3 + a2 * a4) + z32(k) * emsq
                z3(k) = 3.0 * (a3 * a3 + a4 * a4) + z33(k) * emsq
                z11(k) = -6.0 * a1 * a5 + emsq * (-24.0 * x1 * x7 - 6.0 * x3 * x5)
                z12(k) = -6.0 * (a1 * a6 + a3 * a5) + emsq * (-24.0 * (x2 * x7 + x1 * x8) - 6.0 * (x3 * x6 + x4 * x5))
                z13(k) = -6.0 * a3 * a6 + emsq * (-24.0 * x2 * x8 - 6.0 * x4 * x6)
                z21(k) = 6.0 * a2 * a5 + emsq * (24.0 * x1 * x5 - 6.0 * x3 * x7)
                z22(k) = 6.0 * (a4 * a5 + a2 * a6) + emsq * (24.0 * (x2 * x5 + x1 * x6) - 6.0 * (x4 * x7 + x3 * x8))
                z23(k) = 6.0 * a4 * a6 + emsq * (24.0 * x2 * x6 - 6.0 * x4 * x8)
                ' z1 to z3 first hold partial sums and are then doubled, with the betasq terms
                ' added. The doubling uses the value computed just above, so these statements must
                ' stay in this order.
                z1(k) = z1(k) + z1(k) + betasq * z31(k)
                z2(k) = z2(k) + z2(k) + betasq * z32(k)
                z3(k) = z3(k) + z3(k) + betasq * z33(k)
                ' s3 is the body constant cc divided by the mean motion. s1, s2 and s4 scale it by
                ' eccentricity factors, and every periodic amplitude and secular rate below
                ' multiplies one of them.
                s3(k) = cc * xnoi
                s2(k) = -0.5 * s3(k) / rtemsq
                s4(k) = s3(k) * rtemsq
                s1(k) = -15.0 * ecco * s4(k)
                s5(k) = x1 * x3 + x2 * x4
                s6(k) = x2 * x3 + x1 * x4
                s7(k) = x2 * x4 - x1 * x3
                'The lunar pass uses the moon's orbit.
                zcosg = zcosgl : zsing = zsingl : zcosi = zcosil : zsini = zsinil
                ' By the angle-difference identities, these give the cosine and sine of the
                ' satellite node minus the lunar node angle, for use in the lunar pass.
                zcosh = zcoshl * cnodm + zsinhl * snodm
                zsinh = snodm * zcoshl - cnodm * zsinhl
                cc = c1l
            Next
            ' zmol and zmos are the epoch angles that DeepSpacePeriodics advances at znl and zns
            ' per minute. It declares its own copies of those rate constants, which must equal the
            ' ones used here.
            zmol = (4.7199672 + 0.2299715 * day - gam) Mod TWOPI
            zmos = (6.2565837 + 0.017201977 * day) Mod TWOPI

            'Solar periodic terms.
            se2 = 2.0 * s1(0) * s6(0)
            se3 = 2.0 * s1(0) * s7(0)
            si2 = 2.0 * s2(0) * z12(0)
            si3 = 2.0 * s2(0) * (z13(0) - z11(0))
            sl2 = -2.0 * s3(0) * z2(0)
            sl3 = -2.0 * s3(0) * (z3(0) - z1(0))
            sl4 = -2.0 * s3(0) * (-21.0 - 9.0 * emsq) * zes
            sgh2 = 2.0 * s4(0) * z32(0)
            sgh3 = 2.0 * s4(0) * (z33(0) - z31(0))
            sgh4 = -18.0 * s4(0) * zes
            sh2 = -2.0 * s2(0) * z22(0)
            sh3 = -2.0 * s2(0) * (z23(0) - z21(0))
            'Lunar periodic terms.
            ee2 = 2.0 * s1(1) * s6(1)
            e3 = 2.0 * s1(1) * s7(1)
            xi2 = 2.0 * s2(1) * z12(1)
            xi3 = 2.0 * s2(1) * (z13(1) - z11(1))
            xl2 = -2.0 * s3(1) * z2(1)
            xl3 = -2.0 * s3(1) * (z3(1) - z1(1))
            xl4 = -2.0 * s3(1) * (-21.0 - 9.0 * emsq) * zel
            xgh2 = 2.0 * s4(1) * z32(1)
            xgh3 = 2.0 * s4(1) * (z33(1) - z31(1))
            xgh4 = -18.0 * s4(1) * zel
            xh2 = -2.0 * s2(1) * z22(1)
            xh3 = -2.0 * s2(1) * (z23(1) - z21(1))
            'The periodics at epoch are not removed (peo..pho stay zero).

            'Secular lunar-solar rates.
            Const q22 As Double = 0.0000017891679, q31 As Double = 0.0000021460748, q33 As Double = 0.00000022123015,
                root22 As Double = 0.0000017891679, root44 As Double = 0.0000000073636953,
                root54 As Double = 0.0000000021765803, rptim As Double = 0.00437526908801129966,
                root32 As Double = 0.00000037393792, root52 As Double = 0.00000011428639
            ' irez picks the resonance. It is 1 for mean motions between 0.0034906585 and
            ' 0.0052359877 rad/min (periods from 1800 down to 1200 minutes), and 2 for 0.00826 to
            ' 0.00924 rad/min (about 761 to 680 minutes) when e ≥ 0.5. Otherwise it is 0.
            irez = 0
            If no < 0.0052359877 AndAlso no > 0.0034906585 Then irez = 1
            If no >= 0.00826 AndAlso no <= 0.00924 AndAlso ecco >= 0.5 Then irez = 2

            Dim ses As Double = s1(0) * zns * s5(0)
            Dim sis As Double = s2(0) * zns * (z11(0) + z13(0))
            Dim sls As Double = -zns * s3(0) * (z1(0) + z3(0) - 14.0 - 6.0 * emsq)
            Dim sghs As Double = s4(0) * zns * (z31(0) + z33(0) - 6.0)
            Dim shs As Double = -zns * s2(0) * (z21(0) + z23(0))
            ' Within 0.052359877 rad (3°) of 0° or 180°, the solar node rate is zeroed instead of
            ' being divided by a very small sin i at 274.
            If inclo < 0.052359877 OrElse inclo > PI - 0.052359877 Then shs = 0
            If sinim <> 0 Then shs = shs / sinim
            Dim sgs As Double = sghs - cosim * shs
            ' These rates sum the solar and lunar secular effects. DeepSpaceSecular adds rate × t
            ' to the mean elements on every call.
            dedt = ses + s1(1) * znl * s5(1)
            didt = sis + s2(1) * znl * (z11(1) + z13(1))
            dmdt = sls - znl * s3(1) * (z1(1) + z3(1) - 14.0 - 6.0 * emsq)
            Dim sghl As Double = s4(1) * znl * (z31(1) + z33(1) - 6.0)
            Dim shll As Double = -znl * s2(1) * (z21(1) + z23(1))
            If inclo < 0.052359877 OrElse inclo > PI - 0.052359877 Then shll = 0
            domdt = sgs + sghl
            dnodt = shs
            ' Only the lunar node term is still to be divided by sin i, since the solar part was
            ' divided at 274. When sin i is zero it is left out of both rates.
            If sinim <> 0 Then
                domdt -= cosim / sinim * shll
                dnodt += shll / sinim
            End If

            If irez = 0 Then Return
            ' theta is the epoch sidereal angle, in (−2π, 2π). It enters xlamo so that
            ' DeepSpaceSecular's theta at t = 0 matches it.
            Dim theta As Double = gsto Mod TWOPI
            ' aonv is 1/ao in Earth radii, because it inverts the (XKE/n)^(2/3) relation. Its
            ' powers scale each resonance term by its degree.
            Dim aonv As Double = (no / XKE) ^ X2O3
            If irez = 2 Then
                'Geopotential resonance of 12-hour orbits.
                Dim cosisq As Double = cosim * cosim
                Dim em As Double = ecco
                Dim emsq2 As Double = eccsq
                Dim eoc As Double = em * emsq2
                ' The g coefficients are eccentricity polynomials with separate fits on each side
                ' of e = 0.65, 0.715 and 0.7. Example: e = 0.68 takes g211 to g422 from the upper
                ' set, g520 from 316 (e ≤ 0.715), and g533, g521 and g532 from 320 to 322 (e <
                ' 0.7).
                Dim g201 As Double = -0.306 - (em - 0.64) * 0.44
                Dim g211, g310, g322, g410, g422, g520, g521, g532, g533 As Double
                If em <= 0.65 Then
                    g211 = 3.616 - 13.247 * em + 16.29 * emsq2
                    g310 = -19.302 + 117.39 * em - 228.419 * emsq2 + 156.591 * eoc
                    g322 = -18.9068 + 109.7927 * em - 214.6334 * emsq2 + 146.5816 * eoc
                    g410 = -41.122 + 242.694 * em - 471.094 * emsq2 + 313.953 * eoc
                    g422 = -146.407 + 841.88 * em - 1629.014 * emsq2 + 1083.435 * eoc
                    g520 = -532.114 + 3017.977 * em - 5740.032 * emsq2 + 3708.276 * eoc
                Else
                    g211 = -72.099 + 331.819 * em - 508.738 * emsq2 + 266.724 * eoc
                    g310 = -346.844 + 1582.851 * em - 2415.925 * emsq2 + 1246.113 * eoc
                    g322 = -342.585 + 1554.908 * em - 2366.899 * emsq2 + 1215.972 * eoc
                    g410 = -1052.797 + 4758.686 * em - 7193.992 * emsq2 + 3651.957 * eoc
                    g422 = -3581.69 + 16178.11 * em - 24462.77 * emsq2 + 12422.52 * eoc
                    If em > 0.715 Then
                        g520 = -5149.66 + 29936.92 * em - 54087.36 * emsq2 + 31324.56 * eoc
                    Else
                        g520 = 1464.74 - 4664.75 * em + 3763.64 * emsq2
                    End If
                End If
                If em < 0.7 Then
                    g533 = -919.2277 + 4988.61 * em - 9064.77 * emsq2 + 5542.21 * eoc
                    g521 = -822.71072 + 4568.6173 * em - 8491.4146 * emsq2 + 5337.524 * eoc
                    g532 = -853.666 + 4690.25 * em - 8624.77 * emsq2 + 5341.4 * eoc
                Else
                    g533 = -37995.78 + 161616.52 * em - 229838.2 * emsq2 + 109377.94 * eoc
                    g521 = -51752.104 + 218913.95 * em - 309468.16 * emsq2 + 146349.42 * eoc
                    g532 = -40023.88 + 170470.89 * em - 242699.48 * emsq2 + 115605.82 * eoc
                End If
                Dim sini2 As Double = sinim * sinim
                Dim f220 As Double = 0.75 * (1.0 + 2.0 * cosim + cosisq)
                Dim f221 As Double = 1.5 * sini2
                Dim f321 As Double = 1.875 * sinim * (1.0 - 2.0 * cosim - 3.0 * cosisq)
                Dim f322 As Double = -1.875 * sinim * (1.0 + 2.0 * cosim - 3.0 * cosisq)
                Dim f441 As Double = 35.0 * sini2 * f220
                Dim f442 As Double = 39.375 * sini2 * sini2
                Dim f522 As Double = 9.84375 * sinim * (sini2 * (1.0 - 2.0 * cosim - 5.0 * cosisq) +
                    0.33333333 * (-2.0 + 4.0 * cosim + 6.0 * cosisq))
                Dim f523 As Double = sinim * (4.92187512 * sini2 * (-2.0 - 4.0 * cosim + 10.0 * cosisq) +
                    6.56250012 * (1.0 + 2.0 * cosim - 3.0 * cosisq))
                Dim f542 As Double = 29.53125 * sinim * (2.0 - 8.0 * cosim + cosisq * (-12.0 + 8.0 * cosim + 10.0 * cosisq))
                Dim f543 As Double = 29.53125 * sinim * (-2.0 - 8.0 * cosim + cosisq * (12.0 + 8.0 * cosim - 10.0 * cosisq))
                Dim xno2 As Double = no * no
                Dim ainv2 As Double = aonv * aonv
                ' temp1 starts at 3n²/a² and is multiplied by aonv before each higher degree,
                ' giving the 1/a³, 1/a⁴ and 1/a⁵ factors of the 32, 44 and 52/54 terms.
                Dim temp1 As Double = 3.0 * xno2 * ainv2
                Dim temp As Double = temp1 * root22
                d2201 = temp * f220 * g201
                d2211 = temp * f221 * g211
                temp1 *= aonv
                temp = temp1 * root32
                d3210 = temp * f321 * g310
                d3222 = temp * f322 * g322
                temp1 *= aonv
                temp = 2.0 * temp1 * root44
                d4410 = temp * f441 * g410
                d4422 = temp * f442 * g422
                temp1 *= aonv
                temp = temp1 * root52
                d5220 = temp * f522 * g520
                d5232 = temp * f523 * g532
                temp = 2.0 * temp1 * root54
                d5421 = temp * f542 * g521
                d5433 = temp * f543 * g533
                ' xlamo is M + 2·node − 2·theta at epoch, and DeepSpaceSecular at 569 undoes the
                ' same combination to recover mm. xfact makes xni + xfact the rate of that angle.
                xlamo = (mo + nodeo + nodeo - theta - theta) Mod TWOPI
                xfact = mdot + dmdt + 2.0 * (nodedot + dnodt - rptim) - no
            Else
                'Synchronous (24-hour) resonance.
                Dim g200 As Double = 1.0 + emsq * (-2.5 + 0.8125 * emsq)
                Dim g310 As Double = 1.0 + 2.0 * emsq
                Dim g300 As Double = 1.0 + emsq * (-6.0 + 6.60937 * emsq)
                Dim f220 As Double = 0.75 * (1.0 + cosim) * (1.0 + cosim)
                Dim f311 As Double = 0.9375 * sinim * sinim * (1.0 + 3.0 * cosim) - 0.75 * (1.0 + cosim)
                Dim f330 As Double = 1.0 + cosim
                f330 = 1.875 * f330 * f330 * f330
                del1 = 3.0 * no * no * aonv * aonv
                del2 = 2.0 * del1 * f220 * g200 * q22
                del3 = 3.0 * del1 * f330 * g300 * q33 * aonv
                del1 = del1 * f311 * g310 * q31 * aonv
                xlamo = (mo + nodeo + argpo - theta) Mod TWOPI
                xfact = mdot + xpidot - rptim + dmdt + domdt + dnodt - no
            End If
        End Sub

        ''' <summary>
        ''' Propagates to tsince minutes from epoch. Returns 0, or the model's error code (1 mean
        ''' eccentricity out of range, 2 mean motion below zero, 3 perturbed eccentricity out of
        ''' range, 4 semi-latus rectum below zero, 6 the satellite has decayed). r (km) and v (km/s)
        ''' are TEME; am (Earth radii) and em are the mean semi-major axis and eccentricity.
        ''' </summary>
        Public Function Propagate(tsince As Double, r() As Double, v() As Double, ByRef am As Double, ByRef em As Double) As Integer
            ' Secular drift is recomputed from the epoch values on each call. Only the deep-space
            ' resonance integrator carries state from one call to the next.
            Dim t As Double = tsince
            Dim xmdf As Double = mo + mdot * t
            Dim argpdf As Double = argpo + argpdot * t
            Dim nodedf As Double = nodeo + nodedot * t
            Dim argpm As Double = argpdf
            Dim mm As Double = xmdf
            Dim t2 As Double = t * t
            ' tempa, tempe and templ collect the drag changes to semi-major axis, eccentricity and
            ' mean anomaly. The non-simplified branch extends them with cubic and higher powers of
            ' t.
            Dim nodem As Double = nodedf + nodecf * t2
            Dim tempa As Double = 1.0 - cc1 * t
            Dim tempe As Double = bstar * cc4 * t
            Dim templ As Double = t2cof * t2
            If Not isimp Then
                Dim delomg As Double = omgcof * t
                ' delomg and delm move the mean anomaly and the argument of perigee by equal and
                ' opposite amounts, so their sum, and with it xlm, is unchanged.
                Dim delm As Double = xmcof * ((1.0 + eta * Cos(xmdf)) ^ 3 - delmo)
                mm = xmdf + delomg + delm
                argpm = argpdf - delomg - delm
                Dim t3 As Double = t2 * t
                Dim t4 As Double = t3 * t
                tempa = tempa - d2 * t2 - d3 * t3 - d4 * t4
                tempe += bstar * cc5 * (Sin(mm) - sinmao)
                templ += t3cof * t3 + t4 * (t4cof + t * t5cof)
            End If
            Dim nm As Double = no
            em = ecco
            Dim inclm As Double = inclo
            ' DeepSpaceSecular changes the mean elements in place and, for resonant orbits,
            ' replaces nm with the integrated mean motion.
            If deep Then DeepSpaceSecular(t, em, argpm, inclm, mm, nodem, nm)
            If nm <= 0 Then Return 2
            ' am shrinks by tempa², and nm is then recomputed from it, so drag that lowers the
            ' orbit raises the mean motion. Example: tempa = 0.99 gives am at 0.9801 of its
            ' drag-free value and nm about 3.1% higher.
            am = (XKE / nm) ^ X2O3 * tempa * tempa
            nm = XKE / am ^ 1.5
            em -= tempe
            ' On error 1, r and v are not written. Eccentricities between −0.001 and 1e-6 are
            ' raised to 1e-6.
            If em >= 1.0 OrElse em < -0.001 Then Return 1
            If em < 0.000001 Then em = 0.000001
            mm += no * templ
            ' The angles are reduced through the mean longitude xlm, and mm is rebuilt from it, so
            ' mm + argpm + nodem still equals xlm after the reductions.
            Dim xlm As Double = mm + argpm + nodem
            nodem = nodem Mod TWOPI
            argpm = argpm Mod TWOPI
            xlm = xlm Mod TWOPI
            mm = (xlm - argpm - nodem) Mod TWOPI

            ' The periodic terms act on copies, so the em and am returned to the caller stay mean
            ' elements.
            Dim ep As Double = em, xincp As Double = inclm, argpp As Double = argpm, nodep As Double = nodem, mp As Double = mm
            Dim sinip As Double = Sin(inclm), cosip As Double = Cos(inclm)
            Dim xlc As Double = xlcof, ycof As Double = aycof
            Dim c41 As Double = con41, x1m As Double = x1mth2, x7m As Double = x7thm1
            If deep Then
                DeepSpacePeriodics(t, ep, xincp, nodep, argpp, mp)
                ' A negative perturbed inclination is folded back by flipping its sign and
                ' shifting the node and the perigee by π.
                If xincp < 0 Then
                    xincp = -xincp
                    nodep += PI
                    argpp -= PI
                End If
                If ep < 0 OrElse ep > 1 Then Return 3
                ' Because the inclination has changed, the coefficients that depend on it are
                ' recomputed. Near-Earth orbits keep the values from the constructor.
                sinip = Sin(xincp) : cosip = Cos(xincp)
                ycof = -0.5 * J3OJ2 * sinip
                xlc = LCof(sinip, cosip)
                Dim cosisq As Double = cosip * cosip
                c41 = 3.0 * cosisq - 1.0
                x1m = 1.0 - cosisq
                x7m = 7.0 * cosisq - 1.0
            End If

            'Long-period periodics.
            Dim axnl As Double = ep * Cos(argpp)
            Dim temp As Double = 1.0 / (am * (1.0 - ep * ep))
            Dim aynl As Double = ep * Sin(argpp) + temp * ycof
            Dim xl As Double = mp + argpp + nodep + temp * xlc * axnl

            'Kepler's equation.
            Dim u As Double = (xl - nodep) Mod TWOPI
            ' tem5 starts large so the loop runs at least once, which sets sineo1 and coseo1.
            ' After the loop these hold the sine and cosine of the last iterate before its final
            ' correction.
            Dim eo1 As Double = u, tem5 As Double = 9999.9, sineo1 As Double = 0, coseo1 As Double = 0
            Dim ktr As Integer = 1
            ' This is Newton's method for u = E − axnl·sin E + aynl·cos E. It runs at most 10
            ' steps and stops once a step is below 1e-12; each step is capped at ±0.95 rad so a
            ' poor start cannot overshoot.
            While Abs(tem5) >= 0.000000000001 AndAlso ktr <= 10
                sineo1 = Sin(eo1) : coseo1 = Cos(eo1)
                tem5 = 1.0 - coseo1 * axnl - sineo1 * aynl
                tem5 = (u - aynl * coseo1 + axnl * sineo1 - eo1) / tem5
                If Abs(tem5) >= 0.95 Then tem5 = If(tem5 > 0, 0.95, -0.95)
                eo1 += tem5
                ktr += 1
            End While

            'Short-period periodics.
            Dim ecose As Double = axnl * coseo1 + aynl * sineo1
            Dim esine As Double = axnl * sineo1 - aynl * coseo1
            Dim el2 As Double = axnl * axnl + aynl * aynl
            Dim pl As Double = am * (1.0 - el2)
            If pl < 0 Then Return 4
            Dim rl As Double = am * (1.0 - ecose)
            Dim rdotl As Double = Sqrt(am) * esine / rl
            Dim rvdotl As Double = Sqrt(pl) / rl
            Dim betal As Double = Sqrt(1.0 - el2)
            temp = esine / (1.0 + betal)
            Dim sinu As Double = am / rl * (sineo1 - aynl - axnl * temp)
            Dim cosu As Double = am / rl * (coseo1 - axnl + aynl * temp)
            Dim su As Double = Atan2(sinu, cosu)
            Dim sin2u As Double = (cosu + cosu) * sinu
            Dim cos2u As Double = 1.0 - 2.0 * sinu * sinu
            temp = 1.0 / pl
            Dim temp1 As Double = 0.5 * J2 * temp
            Dim temp2 As Double = temp1 * temp
            ' mrt is the radius in Earth radii with the J2 short-period correction. su, xnode and
            ' xinc get the matching corrections to the argument of latitude, node and inclination.
            Dim mrt As Double = rl * (1.0 - 1.5 * temp2 * betal * c41) + 0.5 * temp1 * x1m * cos2u
            su -= 0.25 * temp2 * x7m * sin2u
            Dim xnode As Double = nodep + 1.5 * temp2 * cosip * sin2u
            Dim xinc As Double = xincp + 1.5 * temp2 * cosip * sinip * cos2u
            Dim mvt As Double = rdotl - nm * temp1 * x1m * sin2u / XKE
            Dim rvdot As Double = rvdotl + nm * temp1 * (x1m * cos2u + 1.5 * c41) / XKE

            Dim sinsu As Double = Sin(su), cossu As Double = Cos(su)
            Dim snod As Double = Sin(xnode), cnod As Double = Cos(xnode)
            Dim sini As Double = Sin(xinc), cosi As Double = Cos(xinc)
            ' u is the unit vector toward the satellite and v the unit vector 90° ahead of it in
            ' the orbit plane. Velocity is the radial rate along u plus the transverse rate along
            ' v.
            Dim xmx As Double = -snod * cosi, xmy As Double = cnod * cosi
            Dim ux As Double = xmx * sinsu + cnod * cossu
            Dim uy As Double = xmy * sinsu + snod * cossu
            Dim uz As Double = sini * sinsu
            Dim vx As Double = xmx * cossu - cnod * sinsu
            Dim vy As Double = xmy * cossu - snod * sinsu
            Dim vz As Double = sini * cossu
            Dim vkmpersec As Double = RE * XKE / 60.0
            r(0) = mrt * ux * RE : r(1) = mrt * uy * RE : r(2) = mrt * uz * RE
            v(0) = (mvt * ux + rvdot * vx) * vkmpersec
            v(1) = (mvt * uy + rvdot * vy) * vkmpersec
            v(2) = (mvt * uz + rvdot * vz) * vkmpersec
            ' r and v are written before this test, so a decayed result still carries the computed
            ' position and velocity.
            If mrt < 1.0 Then Return 6
            Return 0
        End Function

        ''' <summary>Deep-space secular effects and resonance integration (dspace), from epoch each call.</summary>
        Private Sub DeepSpaceSecular(t As Double, ByRef em As Double, ByRef argpm As Double, ByRef inclm As Double,
                                     ByRef mm As Double, ByRef nodem As Double, ByRef nm As Double)
            Const fasx2 As Double = 0.13130908, fasx4 As Double = 2.8843198, fasx6 As Double = 0.37448087,
                g22 As Double = 5.7686396, g32 As Double = 0.95240898, g44 As Double = 1.8014998,
                g52 As Double = 1.050833, g54 As Double = 4.4108898, rptim As Double = 0.00437526908801129966,
                stepp As Double = 720.0, step2 As Double = 259200.0

            ' theta advances from the epoch gsto at rptim per minute. It is used only to turn the
            ' resonance angle back into a mean anomaly at 569 or 571.
            Dim theta As Double = (gsto + t * rptim) Mod TWOPI
            em += dedt * t
            inclm += didt * t
            argpm += domdt * t
            nodem += dnodt * t
            mm += dmdt * t
            If irez = 0 Then Return

            'The integration goes on from the last call's step when t lies further out on the same side.
            Dim atime As Double = atimeLast, xni As Double = xniLast, xli As Double = xliLast
            ' The saved state is reused only when t lies on the same side of epoch and beyond the
            ' last step. Example: a first call at t = 1000 steps once to atime = 720 with ft =
            ' 280. A later call at 2000 resumes from 720, while one at 500 or −100 restarts at
            ' epoch.
            If atime = 0 OrElse t * atime <= 0 OrElse Abs(t) < Abs(atime) Then
                atime = 0 : xni = no : xli = xlamo
            End If
            ' The integrator takes fixed 720-minute steps in the direction of t.
            Dim delt As Double = If(t > 0, stepp, -stepp)
            Dim xndt, xldot, xnddt, ft As Double
            Do
                ' The derivatives are evaluated at the current atime before the exit test, so the
                ' final partial step at 566 uses them as well.
                If irez <> 2 Then
                    xndt = del1 * Sin(xli - fasx2) + del2 * Sin(2.0 * (xli - fasx4)) + del3 * Sin(3.0 * (xli - fasx6))
                    xldot = xni + xfact
                    xnddt = del1 * Cos(xli - fasx2) + 2.0 * del2 * Cos(2.0 * (xli - fasx4)) + 3.0 * del3 * Cos(3.0 * (xli - fasx6))
                    xnddt *= xldot
                Else
                    ' The 12-hour terms use the argument of perigee advanced to the integrator's
                    ' own time, atime, rather than to t.
                    Dim xomi As Double = argpo + argpdot * atime
                    Dim x2omi As Double = xomi + xomi
                    Dim x2li As Double = xli + xli
                    xndt = d2201 * Sin(x2omi + xli - g22) + d2211 * Sin(xli - g22) + d3210 * Sin(xomi + xli - g32) +
                        d3222 * Sin(-xomi + xli - g32) + d4410 * Sin(x2omi + x2li - g44) + d4422 * Sin(x2li - g44) +
                        d5220 * Sin(xomi + xli - g52) + d5232 * Sin(-xomi + xli - g52) + d5421 * Sin(xomi + x2li - g54) +
                        d5433 * Sin(-xomi + x2li - g54)
                    xldot = xni + xfact
                    xnddt = d2201 * Cos(x2omi + xli - g22) + d2211 * Cos(xli - g22) + d3210 * Cos(xomi + xli - g32) +
                        d3222 * Cos(-xomi + xli - g32) + d5220 * Cos(xomi + xli - g52) + d5232 * Cos(-xomi + xli - g52) +
                        2.0 * (d4410 * Cos(x2omi + x2li - g44) + d4422 * Cos(x2li - g44) + d5421 * Cos(xomi + x2li - g54) +
                        d5433 * Cos(-xomi + x2li - g54))
                    xnddt *= xldot
                End If
                ' The loop stops when t lies within one step. ft is the remainder, with |ft| <
                ' 720.
                If Abs(t - atime) < stepp Then
                    ft = t - atime
                    Exit Do
                End If
                ' step2 equals 720²/2, so both updates are second-order Taylor steps. The sign of
                ' delt sets the direction, while the squared term is positive either way.
                xli += xldot * delt + xndt * step2
                xni += xndt * delt + xnddt * step2
                atime += delt
            Loop
            ' The saved state is the last full step, not t itself, so the next call can continue
            ' from it.
            atimeLast = atime : xniLast = xni : xliLast = xli
            nm = xni + xndt * ft + xnddt * ft * ft * 0.5
            Dim xl As Double = xli + xldot * ft + xndt * ft * ft * 0.5
            ' The resonance angle is unwound with the same node, perigee and theta combination
            ' that built xlamo in InitDeepSpace.
            If irez <> 1 Then
                mm = xl - 2.0 * nodem + 2.0 * theta
            Else
                mm = xl - nodem - argpm + theta
            End If
        End Sub

        ''' <summary>Lunar-solar periodics (dpper) applied to the mean elements at t.</summary>
        Private Sub DeepSpacePeriodics(t As Double, ByRef ep As Double, ByRef inclp As Double, ByRef nodep As Double,
                                       ByRef argpp As Double, ByRef mp As Double)
            ' These must equal the values used in InitDeepSpace, which set zmos and zmol and the
            ' amplitudes applied here.
            Const zns As Double = 0.0000119459, zes As Double = 0.01675, znl As Double = 0.00015835218, zel As Double = 0.0549
            Dim zm As Double = zmos + zns * t
            ' zf approximates each body's true anomaly by the first-order equation of the centre,
            ' zm + 2e·sin zm.
            Dim zf As Double = zm + 2.0 * zes * Sin(zm)
            Dim sinzf As Double = Sin(zf)
            ' f2 and f3 depend only on zf. They weight the second and third amplitudes of every
            ' element, and sinzf weights the fourth.
            Dim f2 As Double = 0.5 * sinzf * sinzf - 0.25
            Dim f3 As Double = -0.5 * sinzf * Cos(zf)
            Dim ses As Double = se2 * f2 + se3 * f3
            Dim sis As Double = si2 * f2 + si3 * f3
            Dim sls As Double = sl2 * f2 + sl3 * f3 + sl4 * sinzf
            Dim sghs As Double = sgh2 * f2 + sgh3 * f3 + sgh4 * sinzf
            Dim shs As Double = sh2 * f2 + sh3 * f3
            zm = zmol + znl * t
            zf = zm + 2.0 * zel * Sin(zm)
            sinzf = Sin(zf)
            f2 = 0.5 * sinzf * sinzf - 0.25
            f3 = -0.5 * sinzf * Cos(zf)
            Dim sel As Double = ee2 * f2 + e3 * f3
            Dim sil As Double = xi2 * f2 + xi3 * f3
            Dim sll As Double = xl2 * f2 + xl3 * f3 + xl4 * sinzf
            Dim sghl As Double = xgh2 * f2 + xgh3 * f3 + xgh4 * sinzf
            Dim shll As Double = xh2 * f2 + xh3 * f3
            Dim pe As Double = ses + sel - peo
            Dim pinc As Double = sis + sil - pinco
            Dim pl As Double = sls + sll - plo
            Dim pgh As Double = sghs + sghl - pgho
            Dim ph As Double = shs + shll - pho
            ' Inclination and eccentricity are changed first, because the branch below reads the
            ' perturbed inclination.
            inclp += pinc
            ep += pe
            Dim sinip As Double = Sin(inclp), cosip As Double = Cos(inclp)
            ' At 0.2 rad (about 11.5°) and above, the node correction is divided by sin i
            ' directly. Below it, the node is rebuilt from sin i·sin Ω and sin i·cos Ω so that no
            ' small sine is divided.
            If inclp >= 0.2 Then
                ph /= sinip
                pgh -= cosip * ph
                argpp += pgh
                nodep += ph
                mp += pl
            Else
                'Lyddane modification for low inclinations.
                Dim sinop As Double = Sin(nodep), cosop As Double = Cos(nodep)
                Dim alfdp As Double = sinip * sinop
                Dim betdp As Double = sinip * cosop
                alfdp += ph * cosop + pinc * cosip * sinop
                betdp += -ph * sinop + pinc * cosip * cosop
                nodep = nodep Mod TWOPI
                Dim xls As Double = mp + argpp + cosip * nodep
                xls += pl + pgh - pinc * nodep * sinip
                Dim xnoh As Double = nodep
                nodep = Atan2(alfdp, betdp)
                ' Atan2 returns an angle in (−π, π]. Shifting by 2π keeps the new node within π of
                ' the previous value, so it does not jump a full turn.
                If Abs(xnoh - nodep) > PI Then
                    If nodep < xnoh Then nodep += TWOPI Else nodep -= TWOPI
                End If
                mp += pl
                argpp = xls - mp - cosip * nodep
            End If
        End Sub
    End Class

End Class
