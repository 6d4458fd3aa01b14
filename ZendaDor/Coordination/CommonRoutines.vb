' Provides shared geometry and link-budget helpers for satellite coordination: slant and
' inter-satellite distances, the topocentric angle between two satellites, free-space loss, power
' summation of dB values, and priority and Radio Regulations checks between groups. The distance
' results feed TopocentricAngle, which expects two station-to-satellite distances and the same
' geocentric separation. The two relative alignment routines place the Earth at the origin with
' the wanted satellite on +x and build unit-vector frames at stations and satellites. They then
' compare the azimuths of projected reference vectors. The diagram wrappers turn missing data into
' message strings.
Option Strict On
Option Explicit On

Namespace Coordination
    Public Class CommonRoutines

        ''' <summary>
        ''' Computes the slant range from an earth station (X longitude, Y latitude, in degrees) to
        ''' a geostationary satellite at satlong. gammaES is the central angle to the sub-satellite
        ''' point, taken from cos(lat)·cos(Δlong). A station at the sub-satellite point gives
        ''' gammaES 0 and 42644·√0.7046 ≈ 35,795 km.
        ''' </summary>
        Public Shared Function DistanceEStoSat(ByVal satlong As Single, ByVal esLocation As PointF) As Single
            'Calculate Distance between Sat and ES
            Const d2r As Single = CSng(Math.PI / 180)
            Dim SatESlng As Double = (satlong - esLocation.X) * d2r
            If SatESlng > 180 Then SatESlng -= 360 : If SatESlng < -180 Then SatESlng += 360
            Dim gammaES As Double = Math.Acos(Math.Cos(esLocation.Y * d2r) * Math.Cos(SatESlng))
            Return CSng(42644 * Math.Pow(1 - 0.2954 * Math.Cos(gammaES), 0.5))
        End Function

        ''' <summary>
        ''' Computes the chord between two points at orbit radius Rsat that are geoangsep degrees
        ''' apart at the Earth's centre. For 2° the result is 2·42166·sin 1° ≈ 1472 km.
        ''' </summary>
        Public Shared Function DistanceSattoSat(ByVal geoangsep As Single) As Single
            'Calculate Distance between 2 Sats
            'Uses Satellite to satellite geometer
            Const Rsat As Single = 42166.0!
            'Assuming that both i and w satellites have the same height
            Return CSng(2 * Rsat * Math.Sin(geoangsep * (Math.PI / 180) / 2))
        End Function

        ''' <summary>
        ''' Applies the law of cosines to the triangle station–satellite–satellite. d1 and d2 are
        ''' the station's distances to each satellite and the third side is the inter-satellite
        ''' chord, so the result is the angle at the station in degrees. With d1 = d2 and geoangsep
        ''' 0, the cosine is 1 and the angle is 0.
        ''' </summary>
        Public Shared Function TopocentricAngle(ByVal d1 As Single, ByVal d2 As Single, ByVal geoangsep As Single) As Single
            'Calculate Topocentric Angle between vSat to ES line and iSat to ES line
            Const Rsat As Single = 42166.0!
            Const d2r As Single = CSng(Math.PI / 180)
            Const r2d As Single = CSng(180 / Math.PI)
            Dim numerator As Single = CSng(d1 ^ 2 + d2 ^ 2 - (2 * Rsat * Math.Sin(geoangsep * d2r / 2)) ^ 2)
            Dim denominator As Single = 2 * d1 * d2
            ' Math.Min stops single-precision rounding from pushing the cosine just above 1, where
            ' Acos would return NaN.
            Return CSng(Math.Acos(Math.Min(numerator / denominator, 1.0!)) * r2d)
        End Function

        ''' <summary>
        ''' Returns free-space loss in dB, in the MHz/km form. Distances below 1 are treated as 1,
        ''' so Log10 never sees zero. For example, 1000 MHz over 1000 km gives 60 + 60 + 32.45 =
        ''' 152.45 dB.
        ''' </summary>
        Public Shared Function FreeSpaceLoss(ByVal freq As Single, ByVal d As Single) As Single
            '20log(f)+ 20log(d) + 32.45'
            FreeSpaceLoss = CSng(20 * (Math.Log10(freq) + Math.Log10(Math.Max(d, 1.0!))) + 32.45)
        End Function

        ''' <summary>
        ''' Returns true for every finding except Unfavourable, including any default value.
        ''' </summary>
        Public Shared Function ConformsWithRR(ByVal group As Data.cGroupData) As Boolean
            Return (group.FindingsConfirmityWithRR <> FilingData.GroupData.typFindingsConformityWithRR.Unfavourable)
        End Function

        ''' <summary>
        ''' The v group loses priority if it has no regulatory receipt date, if its notice's
        ''' notification reason is Null or U, or if the i group's receipt date is strictly earlier.
        ''' Equal dates, or an i group without a date, leave priority with v.
        ''' </summary>
        Public Shared Function HasPriority(ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData) As Boolean
            Dim vReason As FilingData.NoticeData.typNotificationReason = vGroup.Parent.Parent.NotificationReason
            Dim iReason As FilingData.NoticeData.typNotificationReason = iGroup.Parent.Parent.NotificationReason

            Dim DateReceiptValue As Date? = vGroup.RegulatoryDateReceipt, ICDateReceiptValue As Date? = iGroup.RegulatoryDateReceipt
            If Not DateReceiptValue.HasValue Then
                'v does not have priority 
                Return False
            Else
                If vReason = FilingData.NoticeData.typNotificationReason.Null OrElse vReason = FilingData.NoticeData.typNotificationReason.U Then
                    'unprotected ( equal to something not valid or unknown)
                    Return False
                Else
                    If DateReceiptValue.HasValue AndAlso ICDateReceiptValue.HasValue AndAlso ICDateReceiptValue.Value < DateReceiptValue.Value Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            End If
        End Function

        'Calculate Relative Alignment angle for Downlink
        Public Shared Function RelativeAlignmentAngle_Linear_Downlink(ByVal Wes As PointF, ByVal Wbore As PointF, ByVal Wsatlng As Single, _
                                                                      ByVal Ibore As PointF, ByVal Isatlng As Single) As Single
            ' Inputs are longitude (X) and latitude (Y) in degrees. Longitudes are measured from
            ' the v satellite, so it sits on +x at distance a, ground points lie on the unit
            ' sphere, and the i satellite lies in the equatorial plane at radius a. The result is
            ' the absolute difference of two Atan2 azimuths, each in (−180°, 180°], so it can
            ' range from 0 up to 360 degrees.
            Const a As Double = 6.61072
            Const d2r As Double = Math.PI / 180 'radian/degree
            Const r2d As Double = 180 / Math.PI 'degree/radian
            Dim esi As Double = Wes.Y * d2r, boresiteWi As Double = Wbore.Y * d2r, boresiteIi As Double = Ibore.Y * d2r
            Dim sl_es As Double = Wes.X * d2r, boresitelngW As Double = Wbore.X * d2r, sl_subsatp As Double = Wsatlng * d2r
            Dim boresitelngI As Double = Ibore.X * d2r, sl_subsatq As Double = Isatlng * d2r
            'Satellite q is i satellite and p is v satellite
            Dim i_hat As New Vector3D(1, 0, 0)
            Dim j_hat As New Vector3D(0, 1, 0)
            Dim k_hat As New Vector3D(0, 0, 1)
            Dim ux_es = Math.Cos(esi) * Math.Cos(sl_es - sl_subsatp)
            Dim uy_es = Math.Cos(esi) * Math.Sin(sl_es - sl_subsatp)
            Dim uz_es = Math.Sin(esi)
            Dim u_es As New Vector3D(ux_es, uy_es, uz_es)
            Dim es As Vector3D = u_es.Clone()
            Dim ux_p = Math.Cos(boresiteWi) * Math.Cos(boresitelngW - sl_subsatp)
            Dim uy_p = Math.Cos(boresiteWi) * Math.Sin(boresitelngW - sl_subsatp)
            Dim uz_p = Math.Sin(boresiteWi)
            Dim u_p As New Vector3D(ux_p, uy_p, uz_p)
            Dim XSatp As New Vector3D(a, 0, 0)
            ' upz is the unit direction from the station to the v satellite. Together with up_ns
            ' and up_we it forms the station's local frame.
            Dim upz As Vector3D = (XSatp - es).Clone().Normalize()
            Dim up_ns As Vector3D = j_hat.Clone()
            If Wes.X <> Wbore.X OrElse Wes.Y <> Wbore.Y Then
                up_ns = u_es.CrossProduct(upz).Normalize()
            End If
            Dim up_we As Vector3D = upz.CrossProduct(up_ns)
            Dim ux_q = Math.Cos(boresiteIi) * Math.Cos(boresitelngI - sl_subsatp)
            Dim uy_q = Math.Cos(boresiteIi) * Math.Sin(boresitelngI - sl_subsatp)
            Dim uz_q = Math.Sin(boresiteIi)
            Dim u_q As New Vector3D(ux_q, uy_q, uz_q)
            Dim ux_XSatq = a * Math.Cos(sl_subsatq - sl_subsatp)
            Dim uy_XSatq = a * Math.Sin(sl_subsatq - sl_subsatp)
            Dim uz_XSatq As Double = 0
            Dim XSatq As New Vector3D(ux_XSatq, uy_XSatq, uz_XSatq)
            ' anv points from the v satellite toward its boresight point. Crossing it with k_hat
            ' and then crossing again gives the beam frame (upw_we, upw_ns, anv).
            Dim ups_w = (XSatp - u_p).Clone().Normalize()
            Dim anv As Vector3D = Vector3D.Zero() - ups_w
            Dim upw_ns = anv.CrossProduct(k_hat).Normalize()
            Dim upw_we As Vector3D = upw_ns.CrossProduct(anv)
            '---------------------------------------------------------
            'going to define up_ns, and up_we for i st
            Dim ups_b = (XSatq - u_q).Clone().Normalize()
            Dim aqv As Vector3D = Vector3D.Zero() - ups_b
            Dim upb_ns = aqv.CrossProduct(k_hat)
            Dim upb_we = upb_ns.CrossProduct(aqv)
            ' Gives the off-boresight angle at the v satellite toward the station (−upz points
            ' from the satellite to the station). theta_I_ES is the azimuth of that direction,
            ' taken as Atan2 of the north-south part over the west-east part.
            Dim relativeAngle_es As Double = Math.Acos(anv.DotProduct(Vector3D.Zero() - upz))
            Dim theta_I_ES As Double = Math.Atan2(upw_ns.DotProduct(Vector3D.Zero() - upz), upw_we.DotProduct(Vector3D.Zero() - upz))
            ' Builds a reference vector in beam coordinates (we, ns, boresight). At a relative
            ' angle of 0, x = sinθ·cosθ − cosθ·sinθ = 0 and y = sin²θ + cos²θ = 1, giving the
            ' beam's north-south axis (0, 1, 0).
            Dim ux_e_ifp = Math.Sin(theta_I_ES) * Math.Cos(relativeAngle_es) * Math.Cos(theta_I_ES) + Math.Cos(theta_I_ES) * -Math.Sin(theta_I_ES)
            Dim uy_e_ifp = Math.Sin(theta_I_ES) * Math.Cos(relativeAngle_es) * Math.Sin(theta_I_ES) + Math.Cos(theta_I_ES) * Math.Cos(theta_I_ES)
            Dim uz_e_ifp = Math.Sin(theta_I_ES) * -Math.Sin(relativeAngle_es)
            Dim u_s_e_ifp As New Vector3D(ux_e_ifp, uy_e_ifp, uz_e_ifp)
            ' Each ums vector holds one global coordinate of the three beam axes, so dotting it
            ' with a beam-frame vector gives that vector in global coordinates.
            Dim ux_ums = New Vector3D(upw_we.X, upw_ns.X, anv.X)
            Dim uy_ums = New Vector3D(upw_we.Y, upw_ns.Y, anv.Y)
            Dim uz_ums = New Vector3D(upw_we.Z, upw_ns.Z, anv.Z)
            Dim u_ez_loc As New Vector3D(ux_ums.DotProduct(u_s_e_ifp), uy_ums.DotProduct(u_s_e_ifp), uz_ums.DotProduct(u_s_e_ifp))
            ' theta_G_ES is Atan2(west-east part, north-south part) in the station frame.
            ' theta_B_ES below uses the same convention despite the swapped h/v names, so the two
            ' can be subtracted.
            Dim ue_v As Double = up_ns.DotProduct(u_ez_loc)
            Dim ue_h As Double = up_we.DotProduct(u_ez_loc)
            Dim ue_z As Double = upz.DotProduct(u_ez_loc)
            Dim theta_G_ES As Double = Math.Atan2(ue_h, ue_v)
            '------------------------------------------------------------------------------
            Dim us_b = (XSatq - es).Clone().Normalize()
            Dim relativeAngle_b As Double = Math.Acos(aqv.DotProduct(Vector3D.Zero() - us_b))
            Dim theta_I_b As Double = Math.Atan2(upb_ns.DotProduct(Vector3D.Zero() - us_b), upb_we.DotProduct(Vector3D.Zero() - us_b))
            Dim ux_b_ifp = Math.Sin(theta_I_b) * Math.Cos(relativeAngle_b) * Math.Cos(theta_I_b) + Math.Cos(theta_I_b) * -Math.Sin(theta_I_b)
            Dim uy_b_ifp = Math.Sin(theta_I_b) * Math.Cos(relativeAngle_b) * Math.Sin(theta_I_b) + Math.Cos(theta_I_b) * Math.Cos(theta_I_b)
            Dim uz_b_ifp = Math.Sin(theta_I_b) * -Math.Sin(relativeAngle_b)
            Dim us_b_ifp As New Vector3D(ux_b_ifp, uy_b_ifp, uz_b_ifp)
            Dim ux_b_lmp = New Vector3D(upb_we.X, upb_ns.X, aqv.X)
            Dim uy_b_lmp = New Vector3D(upb_we.Y, upb_ns.Y, aqv.Y)
            Dim uz_b_lmp = New Vector3D(upb_we.Z, upb_ns.Z, aqv.Z)
            Dim u_b_ifp As New Vector3D(ux_b_lmp.DotProduct(us_b_ifp), uy_b_lmp.DotProduct(us_b_ifp), uz_b_lmp.DotProduct(us_b_ifp))
            Dim us_h As Double = up_ns.DotProduct(u_b_ifp)
            Dim us_v As Double = up_we.DotProduct(u_b_ifp)
            Dim us_z As Double = upz.DotProduct(u_b_ifp)
            Dim theta_B_ES As Double = Math.Atan2(us_v, us_h)
            Return CSng(Math.Abs(theta_G_ES - theta_B_ES) * r2d)
        End Function


        'Calculate Relative Alignment angle for Uplink
        Public Shared Function RelativeAlignmentAngle_Linear_Uplink(ByVal Wes As PointF, ByVal Wbore As PointF, ByVal Wsatlng As Single, _
                                                           ByVal Ies As PointF, ByVal Ibore As PointF, ByVal Isatlng As Single) As Single
            ' In this uplink form, Wes is the wanted station, Ies the interfering station, and
            ' Wbore and Ibore the boresight points of the v and i satellites. Both compared
            ' azimuths are read in the v satellite's beam frame, and the result is their absolute
            ' difference in degrees, from 0 to 360.
            Const a As Double = 6.61072
            Const d2r As Double = Math.PI / 180 'radian/degree
            Const r2d As Double = 180 / Math.PI 'degree/radian
            Dim WestesiLat As Double = Wes.Y * d2r, boresiteWi As Double = Wbore.Y * d2r, IEstesiLat As Double = Ies.Y * d2r, boresiteIi As Double = Ibore.Y * d2r
            Dim sl_es As Double = Wes.X * d2r, boresitelngW As Double = Wbore.X * d2r, subsatpLong As Double = Wsatlng * d2r, ES_Inc_Long As Double = Ies.X * d2r
            Dim boresitelngI As Double = Ibore.X * d2r, sl_subsatq As Double = Isatlng * d2r
            'Satellite q is i satellite and p is v satellite
            Dim i_hat As New Vector3D(1, 0, 0)
            Dim j_hat As New Vector3D(0, 1, 0)
            Dim k_hat As New Vector3D(0, 0, 1)
            Dim ux_es = Math.Cos(WestesiLat) * Math.Cos(sl_es - subsatpLong)
            Dim uy_es = Math.Cos(WestesiLat) * Math.Sin(sl_es - subsatpLong)
            Dim uz_es = Math.Sin(WestesiLat)
            Dim u_es As New Vector3D(ux_es, uy_es, uz_es)
            Dim es As Vector3D = u_es.Clone()
            Dim ux_p = Math.Cos(boresiteWi) * Math.Cos(boresitelngW - subsatpLong)
            Dim uy_p = Math.Cos(boresiteWi) * Math.Sin(boresitelngW - subsatpLong)
            Dim uz_p = Math.Sin(boresiteWi)
            Dim u_p As New Vector3D(ux_p, uy_p, uz_p)
            Dim XSatp As New Vector3D(a, 0, 0)
            Dim upz As Vector3D = (XSatp - es).Clone().Normalize()
            Dim up_ns As Vector3D = j_hat.Clone()
            If Wes.X <> Wbore.X OrElse Wes.Y <> Wbore.Y Then
                up_ns = u_es.CrossProduct(upz).Normalize()
            End If
            Dim up_we As Vector3D = upz.CrossProduct(up_ns)
            Dim ux_q = Math.Cos(IEstesiLat) * Math.Cos(ES_Inc_Long - subsatpLong)
            Dim uy_q = Math.Cos(IEstesiLat) * Math.Sin(ES_Inc_Long - subsatpLong)
            Dim uz_q = Math.Sin(IEstesiLat)
            Dim u_q_loc As New Vector3D(ux_q, uy_q, uz_q)
            Dim u_q As Vector3D = u_q_loc.Clone()
            Dim ux_qar = Math.Cos(boresiteIi) * Math.Cos(boresitelngI - subsatpLong)
            Dim uy_qar = Math.Cos(boresiteIi) * Math.Sin(boresitelngI - subsatpLong)
            Dim uz_qar = Math.Sin(boresiteIi)
            Dim u_q_bor As New Vector3D(ux_qar, uy_qar, uz_qar)
            Dim ux_XSatq = a * Math.Cos(sl_subsatq - subsatpLong)
            Dim uy_XSatq = a * Math.Sin(sl_subsatq - subsatpLong)
            Dim uz_XSatq As Double = 0
            Dim XSatq As New Vector3D(ux_XSatq, uy_XSatq, uz_XSatq)
            ' Sets up the interfering station's frame: upq_w points from it to the i satellite,
            ' and upq_ns and upq_we are perpendicular to it.
            Dim upq_w As Vector3D = (XSatq - u_q).Clone().Normalize()
            Dim upq_ns = u_q_loc.CrossProduct(upq_w).Normalize()
            Dim upq_we As Vector3D = upq_w.CrossProduct(upq_ns)
            Dim ups_w = (XSatp - u_p).Clone().Normalize()
            Dim anv As Vector3D = Vector3D.Zero() - ups_w
            Dim upw_ns = anv.CrossProduct(k_hat).Normalize()
            Dim upw_we As Vector3D = upw_ns.CrossProduct(anv)
            '---------------------------------------------------------
            'going to define up_ns, and up_we for i st
            Dim ups_b = (XSatq - u_q_bor).Clone().Normalize()
            Dim aqv As Vector3D = Vector3D.Zero() - ups_b
            Dim upb_ns = aqv.CrossProduct(k_hat)
            Dim upb_we = upb_ns.CrossProduct(aqv)
            ' These are the rows of the matrix whose columns are the wanted-station axes (up_ns,
            ' up_we, upz).
            Dim uxa_ns = New Vector3D(up_ns.X, up_we.X, upz.X)
            Dim uya_ns = New Vector3D(up_ns.Y, up_we.Y, upz.Y)
            Dim uza_ns = New Vector3D(up_ns.Z, up_we.Z, upz.Z)

            '-----
            Dim relativeAngle_Wq As Double = Math.Acos(anv.DotProduct(Vector3D.Zero() - upz))
            Dim theta_W_Wq As Double = Math.Atan2(upw_ns.DotProduct(Vector3D.Zero() - upz), upw_we.DotProduct(Vector3D.Zero() - upz))
            Dim ux_Wq_ifp = Math.Sin(theta_W_Wq) * Math.Cos(relativeAngle_Wq) * Math.Cos(theta_W_Wq) + Math.Cos(theta_W_Wq) * -Math.Sin(theta_W_Wq)
            Dim uy_Wq_ifp = Math.Sin(theta_W_Wq) * Math.Cos(relativeAngle_Wq) * Math.Sin(theta_W_Wq) + Math.Cos(theta_W_Wq) * Math.Cos(theta_W_Wq)
            Dim uz_Wq_ifp = Math.Sin(theta_W_Wq) * -Math.Sin(relativeAngle_Wq)
            Dim u_Wq_ifp As New Vector3D(ux_Wq_ifp, uy_Wq_ifp, uz_Wq_ifp)
            Dim ux_Wq_p = New Vector3D(upw_we.X, upw_ns.X, anv.X)
            Dim uy_Wq_p = New Vector3D(upw_we.Y, upw_ns.Y, anv.Y)
            Dim uz_Wq_p = New Vector3D(upw_we.Z, upw_ns.Z, anv.Z)
            Dim z_Wq_p As New Vector3D(ux_Wq_p.DotProduct(u_Wq_ifp), uy_Wq_p.DotProduct(u_Wq_ifp), uz_Wq_p.DotProduct(u_Wq_ifp))
            ' Converts to wanted-station coordinates and straight back through the same axes, so
            ' uaq equals z_Wq_p whenever that frame is orthonormal. tetha_A_W is then its
            ' Atan2(west-east, north-south) in the v beam frame.
            Dim uwq_h As Double = up_ns.DotProduct(z_Wq_p)
            Dim uwq_v As Double = up_we.DotProduct(z_Wq_p)
            Dim uwq_z As Double = upz.DotProduct(z_Wq_p)
            Dim u_Wq_loc As New Vector3D(uwq_h, uwq_v, uwq_z)
            Dim uaq As New Vector3D(uxa_ns.DotProduct(u_Wq_loc), uya_ns.DotProduct(u_Wq_loc), uza_ns.DotProduct(u_Wq_loc))
            Dim uaq_h As Double = upw_we.DotProduct(uaq)
            Dim uaq_v As Double = upw_ns.DotProduct(uaq)
            Dim uaq_z As Double = anv.DotProduct(uaq)

            Dim tetha_A_W As Double = Math.Atan2(uaq_h, uaq_v)
            '-----

            Dim uq_s As Vector3D = Vector3D.Zero() - upq_w
            Dim uqs_we As Double = upb_we.DotProduct(uq_s)
            Dim uqs_ns As Double = upb_ns.DotProduct(uq_s)
            Dim relativeAngle_esp As Double = Math.Acos(aqv.DotProduct(uq_s))
            Dim theta_G_b As Double = Math.Atan2(uqs_ns, uqs_we)
            Dim ux_esp_ifp = Math.Sin(theta_G_b) * Math.Cos(relativeAngle_esp) * Math.Cos(theta_G_b) + Math.Cos(theta_G_b) * -Math.Sin(theta_G_b)
            Dim uy_esp_ifp = Math.Sin(theta_G_b) * Math.Cos(relativeAngle_esp) * Math.Sin(theta_G_b) + Math.Cos(theta_G_b) * Math.Cos(theta_G_b)
            Dim uz_esp_ifp = Math.Sin(theta_G_b) * -Math.Sin(relativeAngle_esp)
            Dim u_esp_ifp As New Vector3D(ux_esp_ifp, uy_esp_ifp, uz_esp_ifp)
            Dim ux_esp_p = New Vector3D(upb_we.X, upb_ns.X, aqv.X)
            Dim uy_esp_p = New Vector3D(upb_we.Y, upb_ns.Y, aqv.Y)
            Dim uz_esp_p = New Vector3D(upb_we.Z, upb_ns.Z, aqv.Z)
            Dim u_esp_vector As New Vector3D(ux_esp_p.DotProduct(u_esp_ifp), uy_esp_p.DotProduct(u_esp_ifp), uz_esp_p.DotProduct(u_esp_ifp))
            Dim uep_h As Double = upq_ns.DotProduct(u_esp_vector)
            Dim uep_v As Double = upq_we.DotProduct(u_esp_vector)
            Dim uep_z As Double = upq_w.DotProduct(u_esp_vector)
            Dim theta_G_W As Double = Math.Atan2(uep_h, uep_v)
            ' ue_b points from the interfering station to the v satellite. theta_I_ES is its
            ' azimuth, and relativeAngle_es is its angle off the station's line to the i
            ' satellite.
            Dim ue_b As Vector3D = (XSatp - u_q).Clone().Normalize()
            Dim ue_b_h As Double = upq_ns.DotProduct(ue_b)
            Dim ue_b_v As Double = upq_we.DotProduct(ue_b)
            Dim relativeAngle_es As Double = Math.Acos(upq_w.DotProduct(ue_b))
            Dim theta_I_ES As Double = Math.Atan2(ue_b_v, ue_b_h)
            ' Adding theta_G_W rotates the reference vector. At relativeAngle_es 0 it reduces to
            ' (sin theta_G_W, cos theta_G_W, 0); it is then taken to global coordinates and
            ' projected on the v beam frame.
            Dim ux_ES_ifp = Math.Sin(theta_I_ES + theta_G_W) * Math.Cos(relativeAngle_es) * Math.Cos(theta_I_ES) + Math.Cos(theta_I_ES + theta_G_W) * -Math.Sin(theta_I_ES)
            Dim uy_ES_ifp = Math.Sin(theta_I_ES + theta_G_W) * Math.Cos(relativeAngle_es) * Math.Sin(theta_I_ES) + Math.Cos(theta_I_ES + theta_G_W) * Math.Cos(theta_I_ES)
            Dim uz_ES_ifp = Math.Sin(theta_I_ES + theta_G_W) * -Math.Sin(relativeAngle_es)
            Dim u_ES_ifp As New Vector3D(ux_ES_ifp, uy_ES_ifp, uz_ES_ifp)
            Dim ux_ES_p = New Vector3D(upq_ns.X, upq_we.X, upq_w.X)
            Dim uy_ES_p = New Vector3D(upq_ns.Y, upq_we.Y, upq_w.Y)
            Dim uz_ES_p = New Vector3D(upq_ns.Z, upq_we.Z, upq_w.Z)
            Dim ue_b_vector As New Vector3D(ux_ES_p.DotProduct(u_ES_ifp), uy_ES_p.DotProduct(u_ES_ifp), uz_ES_p.DotProduct(u_ES_ifp))
            Dim ueb_we As Double = upw_we.DotProduct(ue_b_vector)
            Dim ueb_ns As Double = upw_ns.DotProduct(ue_b_vector)
            Dim ueb_z As Double = anv.DotProduct(ue_b_vector)
            Dim tetha_A_ES As Double = Math.Atan2(ueb_we, ueb_ns)

            Return CSng(Math.Abs(tetha_A_W - tetha_A_ES) * r2d)
        End Function

        ''' <summary>
        ''' Combines dB values by power: each becomes 10^(−v/10), the terms are summed, and the sum
        ''' is converted back with −10·log10. Two inputs of 10 give 0.2 and about 6.99. With no
        ''' arguments the sum is 0 and the result is positive infinity.
        ''' </summary>
        Public Shared Function PowerAddition(ByVal ParamArray val As Single()) As Single
            Dim sum As Double
            For Each value As Single In val
                sum += System.Math.Pow(10, (-value / 10.0!))
            Next
            Return CSng(-10.0! * Math.Log10(sum))
        End Function

        ''' <summary>
        ''' Returns a fixed message when there is no diagram object; otherwise returns that object's
        ''' co-polar antenna test.
        ''' </summary>
        Public Shared Function Diagrams_SpaceStation_TestAntennaCO(ByVal obj As Diagrams_SpaceStation) As String
            If obj Is Nothing Then Return "No Co-Polar Antenna Data found"
            Return obj.Test_AntennaCO()
        End Function

        ''' <summary>
        ''' Changes obj in place. If obj has a co-polar antenna but no AG/GSO pattern and the beam
        ''' has a gain, the beam's co-polar antenna is converted at that gain and its custom form is
        ''' stored before testing. The conversion message is discarded.
        ''' </summary>
        Public Shared Function Diagrams_SpaceStation_TestAGGSOCO(ByVal beam As Data.cBeamData, ByVal obj As Diagrams_SpaceStation) As String
            If obj Is Nothing Then Return "No AG/GSO Data found"
            If obj.aggsoCO Is Nothing AndAlso obj.antennaCO IsNot Nothing AndAlso beam.Gain.HasValue Then
                Dim AGGSO As AGGSO_SpaceStation.interfaceSpaceStationAGGSO = beam.Diagrams.antennaCO.ToAGGSO(beam.Gain.Value)
                If AGGSO IsNot Nothing Then
                    Dim message As String = ""
                    obj.aggsoCO = AGGSO.ToCustom(message)
                End If
            End If

            Return obj.Test_AGGSOCO()
        End Function
    End Class
End Namespace
