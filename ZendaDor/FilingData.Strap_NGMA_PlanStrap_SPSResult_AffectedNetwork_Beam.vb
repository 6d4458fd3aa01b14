' Each nested class wraps one row from a filing table (straps, NGMA entries, plan straps, SPS
' results, affected networks and space-station beams) and exposes its columns as typed, nullable
' getters. Each class is built from a DataRow and its columns through the shared Data base, and
' every getter reads the inherited values collection by column name, turning a Nothing entry into
' a Nothing result. Key joins the identifying columns with "|" so records can be matched, and
' OutputFields gives the matching table.* selection for searches. A few methods go further:
' StrapData turns frequencies with a unit symbol into one scale, and BeamData merges its groups'
' frequencies and builds ellipse antenna contours.
Imports ITUAPI

Partial Public Class FilingData

    ''' <summary>
    ''' Strap record: its key is notice id plus strap id, and its frequencies come out already
    ''' scaled by the stored unit symbol.
    ''' </summary>
    <Serializable>
    Public Class StrapData
        Inherits Data

        ''' <summary>
        ''' Hands the row and its columns to the Data base constructor; the getters below read only
        ''' the values collection.
        ''' </summary>
        Public Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Output Fields
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            ' Builds a string-typed search expression labelled "ALL" whose text selects every
            ' column of the [strap] table, so queries return the columns the getters expect.
            Dim res As New SQL.Search.SQLExpression("ALL", "[strap].*", SQL.Search.typExpression.typString)
            Return res
        End Function

        ''' <summary>
        ''' Return the key
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Key() As String
            ' Builds the key from notice id and strap id, in that order, joined by "|"; for
            ' example ntc_id 123 and strp_id 4 give "123|4".
            Dim l As New List(Of String)
            l.Add(values("ntc_id").ToString)
            l.Add(values("strp_id").ToString)

            Return Join(l.ToArray, "|")
        End Function

        ''' <summary>
        ''' Strap Id
        ''' </summary>
        ''' <returns></returns>
        Public Function StrapID() As Integer?
            ' A Nothing entry gives an empty Integer?; any other value goes through CType, so a
            ' numeric type other than Integer is converted rather than rejected.
            Dim value = values("strp_id")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Up Beam
        ''' </summary>
        ''' <returns></returns>
        Public Function BeamUp() As String
            Dim value = values("beam_up")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Down Beam
        ''' </summary>
        ''' <returns></returns>
        Public Function BeamDown() As String
            Dim value = values("beam_dn")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Down Frequency
        ''' </summary>
        ''' <returns></returns>
        Public Function FreqDown() As Single?
            ' Reads the raw value and its unit symbol separately, then combines them only when
            ' both are present.
            Dim freq = Freq_Down()
            Dim syFreq = FreqSymbol_Down()

            ' And evaluates both sides; Len of a Nothing string is 0, so a missing symbol falls
            ' through to Nothing just like a missing frequency.
            If freq.HasValue And Len(syFreq) > 0 Then
                Return ConvertFreqAndSymbolToFreq(freq.Value, syFreq)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Up Frequency
        ''' </summary>
        ''' <returns></returns>
        Public Function FreqUp() As Single?
            ' Same steps as FreqDown, using the uplink columns freq_up and freq_symup.
            Dim freq = Freq_Up()
            Dim syFreq = FreqSymbol_Up()

            If freq.HasValue And Len(syFreq) > 0 Then
                Return ConvertFreqAndSymbolToFreq(freq.Value, syFreq)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Raw frequency as stored, without its unit; FreqDown is the only caller and scales it.
        ''' </summary>
        Private Function Freq_Down() As Single?
            Dim value = values("freq_dn")
            If value Is Nothing Then Return Nothing

            Return CType(value, Single)
        End Function

        Private Function FreqSymbol_Down() As String
            Dim value = values("freq_symdn")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        Private Function Freq_Up() As Single?
            Dim value = values("freq_up")
            If value Is Nothing Then Return Nothing

            Return CType(value, Single)
        End Function

        Private Function FreqSymbol_Up() As String
            Dim value = values("freq_symup")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Convert a frequency symbol into the correct frequency value.
        ''' </summary>
        ''' <param name="freq"></param>
        ''' <param name="symFreq"></param>
        ''' <returns></returns>
        Private Function ConvertFreqAndSymbolToFreq(freq As Single, symFreq As String) As Single
            ' The symbol is trimmed and uppercased first, so " k" matches "K". Values are scaled
            ' relative to M: 500 with "K" gives 0.5, 14 with "G" gives 14000, and "M" or any
            ' unknown symbol leaves the number unchanged.
            Select Case symFreq.Trim.ToUpper
                Case "K"
                    Return freq / 1000
                Case "M"
                    Return freq
                Case "G"
                    Return freq * 1000
                Case Else
                    ' We will just assume we have a MHz
                    Return freq
            End Select
        End Function

    End Class


    ''' <summary>
    ''' NGMA record: its key is notice id plus NGMA id, and it carries the from and to strap ids,
    ''' low and high noise temperature and gain, and an earth station name.
    ''' </summary>
    <Serializable>
    Public Class NGMAData
        Inherits Data

        Public Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Output Fields
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Dim res As New SQL.Search.SQLExpression("ALL", "[ngma].*", SQL.Search.typExpression.typString)
            Return res
        End Function

        ''' <summary>
        ''' Return the key
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Key() As String
            Dim l As New List(Of String)
            ' Builds the key from ntc_id and ngma_id joined by "|", for example "123|7".
            l.Add(values("ntc_id").ToString)
            l.Add(values("ngma_id").ToString)

            Return Join(l.ToArray, "|")
        End Function

        ''' <summary>
        ''' NGMA Id
        ''' </summary>
        ''' <returns></returns>
        Public Function NGMAID() As Integer?
            Dim value = values("ngma_id")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Strap Id (From)
        ''' </summary>
        ''' <returns></returns>
        Public Function StrapID_From() As Integer?
            ' From-strap id; StrapID_To reads strp_id_to the same way.
            Dim value = values("strp_id_fr")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Strap Id (To)
        ''' </summary>
        ''' <returns></returns>
        Public Function StrapID_To() As Integer?
            Dim value = values("strp_id_to")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Noise Temperature (Low)
        ''' </summary>
        ''' <returns></returns>
        Public Function NoiseTemperature_Low() As Integer?
            ' DirectCast only unboxes a stored value that is exactly Integer; a value held as
            ' another numeric type raises InvalidCastException, unlike the CType getters.
            Dim value = values("noise_t_lo")
            If value Is Nothing Then Return Nothing

            Return DirectCast(value, Integer)
        End Function

        ''' <summary>
        ''' AS Gain (Low)
        ''' </summary>
        ''' <returns></returns>
        Public Function Gain_Low() As Single?
            ' CType converts the stored number to Single, so a Double column value is accepted
            ' here.
            Dim value = values("gain_as_lo")
            If value Is Nothing Then Return Nothing

            Return CType(value, Single)
        End Function

        ''' <summary>
        ''' Noise Temperature (High)
        ''' </summary>
        ''' <returns></returns>
        Public Function NoiseTemperature_High() As Integer?
            ' Same exact-Integer requirement as NoiseTemperature_Low, read from noise_t_hr.
            Dim value = values("noise_t_hr")
            If value Is Nothing Then Return Nothing

            Return DirectCast(value, Integer)
        End Function

        ''' <summary>
        ''' AS Gain (High)
        ''' </summary>
        ''' <returns></returns>
        Public Function Gain_High() As Single?
            Dim value = values("gain_as_hr")
            If value Is Nothing Then Return Nothing

            Return CType(value, Single)
        End Function

        ''' <summary>
        ''' Earth Station Name
        ''' </summary>
        ''' <returns></returns>
        Public Function EarthStationName() As String
            Dim value = values("stn_name")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

    End Class


    ''' <summary>
    ''' Plan strap record: it is keyed by notice id plus the uplink and downlink group ids, and it
    ''' also carries the ExOp set, the victim flag, the aggregate tolerance and raw frequencies.
    ''' </summary>
    <Serializable>
    Public Class PlanStrapData
        Inherits Data

        Public Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Output Fields
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Dim res As New SQL.Search.SQLExpression("ALL", "[pl_strap].*", SQL.Search.typExpression.typString)
            Return res
        End Function

        ''' <summary>
        ''' Return the key
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Key() As String
            ' Key order is notice id, up group, down group; for example ntc_id 123, grp_id_up 10
            ' and grp_id_dn 11 give "123|10|11".
            Dim l As New List(Of String)
            l.Add(values("ntc_id").ToString)
            l.Add(values("grp_id_up").ToString)
            l.Add(values("grp_id_dn").ToString)

            Return Join(l.ToArray, "|")
        End Function

        ''' <summary>
        ''' Group Id (Down)
        ''' </summary>
        ''' <returns></returns>
        Public Function GroupID_Down() As Integer?
            Dim value = values("grp_id_dn")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Group Id (Up)
        ''' </summary>
        ''' <returns></returns>
        Public Function GroupID_Up() As Integer?
            Dim value = values("grp_id_up")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' ExOp Set
        ''' </summary>
        ''' <returns></returns>
        Public Function ExOp() As Integer?
            Dim value = values("exop_set")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Victim Op Flag
        ''' </summary>
        ''' <returns></returns>
        Public Function fVictimOp() As String
            ' The flag comes back as the raw stored string, with no trimming or case change.
            Dim value = values("f_victim_op")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Aggregate Tolerance
        ''' </summary>
        ''' <returns></returns>
        Public Function AggTolerance() As Single?
            Dim value = values("agg_tolerance")
            If value Is Nothing Then Return Nothing

            Return CType(value, Single)
        End Function

        ''' <summary>
        ''' Down Frequency
        ''' </summary>
        ''' <returns></returns>
        Public Function Freq_Down() As Single?
            ' Unlike StrapData.FreqDown, no unit symbol is applied; the stored number is returned
            ' as it is.
            Dim value = values("freq_dn")
            If value Is Nothing Then Return Nothing

            Return CType(value, Single)
        End Function

        ''' <summary>
        ''' Up Frequency
        ''' </summary>
        ''' <returns></returns>
        Public Function Freq_Up() As Single?
            Dim value = values("freq_up")
            If value Is Nothing Then Return Nothing

            Return CType(value, Single)
        End Function

    End Class


    ''' <summary>
    ''' SPS result record: its key is the notice id, the affected notice id and the beam name in
    ''' pbeam_name, and it also carries the frequency band, EPM degradation and PFD excess.
    ''' </summary>
    <Serializable>
    Public Class SPSResultData
        Inherits Data

        Public Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Output Fields
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Dim res As New SQL.Search.SQLExpression("ALL", "[sps_results].*", SQL.Search.typExpression.typString)
            Return res
        End Function

        ''' <summary>
        ''' Return the key
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Key() As String
            ' For example ntc_id 123, ntc_id_aff 456 and pbeam_name "B1" give "123|456|B1".
            Dim l As New List(Of String)
            l.Add(values("ntc_id").ToString)
            l.Add(values("ntc_id_aff").ToString)
            l.Add(values("pbeam_name").ToString)

            Return Join(l.ToArray, "|")
        End Function

        ''' <summary>
        ''' Affected Notice Id
        ''' </summary>
        ''' <returns></returns>
        Public Function AffectedNoticeID() As Integer?
            Dim value = values("ntc_id_aff")
            If value Is Nothing Then Return Nothing

            ' CInt also converts numeric strings and rounds fractional numbers, so this getter
            ' accepts more stored types than the DirectCast getters below.
            Return CInt(value)
        End Function

        ''' <summary>
        ''' Freq Band
        ''' </summary>
        ''' <returns></returns>
        Public Function FreqBand() As String
            Dim value = values("freq_band")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' EPM Degredation
        ''' </summary>
        ''' <returns></returns>
        Public Function EPMDegredation() As Single?
            Dim value = values("epm_dgr")
            If value Is Nothing Then Return Nothing

            ' DirectCast needs the stored value to be exactly Single; a Double raises
            ' InvalidCastException.
            Return DirectCast(value, Single)
        End Function

        ''' <summary>
        ''' PFD Excess
        ''' </summary>
        ''' <returns></returns>
        Public Function PFDExcess() As Single?
            Dim value = values("pfd_exc")
            If value Is Nothing Then Return Nothing

            Return DirectCast(value, Single)
        End Function

    End Class


    ''' <summary>
    ''' Affected-network record from the tr_aff_ntw table, keyed by notice id alone.
    ''' </summary>
    <Serializable>
    Public Class AffectedNetworkData
        Inherits Data

        ''' <summary>
        ''' Builds a record from another record's values instead of a DataRow; the source object's
        ''' values object is assigned, not rebuilt.
        ''' </summary>
        Public Sub New(obj As AffectedNetworkData)
            values = obj.values
        End Sub

        Public Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Output Fields
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Dim res As New SQL.Search.SQLExpression("ALL", "[tr_aff_ntw].*", SQL.Search.typExpression.typString)
            Return res
        End Function

        ''' <summary>
        ''' Return the key
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Key() As String
            ' The key is the ntc_id value alone, turned into a String by the function's return
            ' type.
            Return values("ntc_id")
        End Function

        ''' <summary>
        ''' Notice ID
        ''' </summary>
        ''' <returns></returns>
        Public Function NoticeID() As Integer?
            Dim value = values("ntc_id")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Provision
        ''' </summary>
        ''' <returns></returns>
        Public Function Provision() As String
            Dim value = values("coord_prov")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Agreement Code
        ''' </summary>
        ''' <returns></returns>
        Public Function AgreementCode() As String
            Dim value = values("agree_st")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Affected Notice ID
        ''' </summary>
        ''' <returns></returns>
        Public Function AffectedNoticeID() As Integer?
            ' The affected notice id comes from aff_ntc_id; SPSResultData reads the matching id
            ' from a column named ntc_id_aff.
            Dim value = values("aff_ntc_id")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Admin
        ''' </summary>
        ''' <returns></returns>
        Public Function Admin() As String
            Dim value = values("adm")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Network Organisation
        ''' </summary>
        ''' <returns></returns>
        Public Function NetworkOrganisation() As String
            Dim value = values("ntwk_org")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Satellite Name
        ''' </summary>
        ''' <returns></returns>
        Public Function SatelliteName() As String
            Dim value = values("sat_name")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Orbital Position
        ''' </summary>
        ''' <returns></returns>
        Public Function OrbitalPosition() As Single?
            Dim value = values("long_nom")
            If value Is Nothing Then Return Nothing

            ' CSng converts any numeric or numeric-string value to Single before it is wrapped in
            ' Single?.
            Return CSng(value)
        End Function

        ''' <summary>
        ''' Notification Reason
        ''' </summary>
        ''' <returns></returns>
        Public Function NotificationReason() As String
            Dim value = values("ntf_rsn")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Status Code
        ''' </summary>
        ''' <returns></returns>
        Public Function StatusCode() As String
            Dim value = values("coord_st")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Processing Status
        ''' </summary>
        ''' <returns></returns>
        Public Function ProcessingStatus() As String
            Dim value = values("st_aff")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Causing Interference
        ''' </summary>
        ''' <returns></returns>
        Public Function CausingInterferenceCode() As String
            Dim value = values("f_cause")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' Receiving Interference
        ''' </summary>
        ''' <returns></returns>
        Public Function ReceivingInterferenceCode() As String
            Dim value = values("f_rec")
            If value Is Nothing Then Return Nothing

            Return CType(value, String)
        End Function

        ''' <summary>
        ''' IFIC Number
        ''' If not available, returns NULL value
        ''' </summary>
        ''' <returns></returns>
        Public Function IFICNumber() As Integer?
            ' The wic_no column is optional in this record, so the key is checked first; when the
            ' column is absent, Nothing is returned instead of indexing a key that is not there.
            If Not values.ContainsKey("wic_no") Then Return Nothing

            Dim value = values("wic_no")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

    End Class


    Partial Public Class TransactionCoordinationInformationData
        Inherits Data

        ''' <summary>
        ''' Byte-backed agreement categories; None is only returned when agree_st holds no value.
        ''' </summary>
        Public Enum typAgree As Byte
            None = 0
            ExclusionOfTerritory = 1
            TerrestrialServices = 2
            SpaceServices = 3
            Other = 4
        End Enum

        ''' <summary>
        ''' Agree St
        ''' </summary>
        ''' <returns></returns>
        Public Function AgreeSt() As typAgree
            ' Maps the single-letter agree_st code to typAgree; for example "T" gives
            ' TerrestrialServices.
            Dim value = values("agree_st")
            If value Is Nothing Then
                Return typAgree.None
            Else
                ' The match is exact and case-sensitive with no trimming, so "t" or "T " throws,
                ' as does any letter other than E, T, S or O.
                Select Case value.ToString
                    Case "E"
                        Return typAgree.ExclusionOfTerritory
                    Case "T"
                        Return typAgree.TerrestrialServices
                    Case "S"
                        Return typAgree.SpaceServices
                    Case "O"
                        Return typAgree.Other
                    Case Else
                        Throw New Exception("Agree St Type Not Found")
                End Select
            End If
        End Function

    End Class

    <Serializable>
    Partial Public Class BeamData
        Inherits Data

        ' Groups in the beam
        Public Groups As New List(Of GroupData)

#Region "Plot Module"
        Private Diagrams As Diagrams_SpaceStation = Nothing

#End Region

        Public Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Output Fields
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            ' Selects every column of the [s_beam] table so the beam getters find their columns.
            Dim res As New SQL.Search.SQLExpression("ALL", "[s_beam].*", SQL.Search.typExpression.typString)
            Return res
        End Function

        ''' <summary>
        ''' Return the key
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Key() As String
            ' The key is notice id, emission/reception code and beam name, for example
            ' "123|E|SPOT1"; the same beam name can therefore appear once for emission and once
            ' for reception.
            Dim l As New List(Of String)
            l.Add(values("ntc_id").ToString)
            l.Add(values("emi_rcp").ToString)
            l.Add(values("beam_name").ToString)

            Return Join(l.ToArray, "|")
        End Function

        ''' <summary>
        ''' Return as String
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String
            ' Gives the emission/reception code followed by the beam name, for example "E, SPOT1".
            Dim l As New List(Of String)
            l.Add(values("emi_rcp").ToString)
            l.Add(Name())

            Return Join(l.ToArray, ", ")
        End Function

        ''' <summary>
        ''' Starts from an empty Frequencies and folds each group in with Union; the result of each
        ''' Union is kept for the next step.
        ''' </summary>
        Public Function ToFrequencies() As Frequencies
            Dim freqs As New Frequencies

            For Each group In Groups
                ' Passes True to every group's ToFrequencies so the groups' results are combined
                ' in the same way.
                freqs = freqs.Union(group.ToFrequencies(True))
            Next

            Return freqs
        End Function

        ''' <summary>
        ''' EMI RCP
        ''' </summary>
        ''' <returns></returns>
        Public Function EmissionDirection() As typEmissionDirection
            ' "E" (emission) maps to Downlink and "R" (reception) maps to Uplink; a Nothing value
            ' gives None.
            Dim value = values("emi_rcp")
            If value Is Nothing Then
                Return typEmissionDirection.None
            Else
                ' Exact, case-sensitive match; any other code, lowercase included, throws.
                Select Case value.ToString
                    Case "E"
                        Return typEmissionDirection.Downlink
                    Case "R"
                        Return typEmissionDirection.Uplink
                    Case Else
                        Throw New Exception("Emission direction not known")
                End Select
            End If
        End Function

        ''' <summary>
        ''' Returns whether the beam is steerable - F_Steer is Y or N
        ''' </summary>
        ''' <returns></returns>
        Public Function IsSteerable() As Boolean
            Dim value = values("f_steer")
            If value Is Nothing Then
                Return False
            Else
                ' Uppercases and trims first, so " y" counts as steerable; anything other than Y,
                ' including a Nothing value, gives False.
                If value.ToString.ToUpper.Trim = "Y" Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Gain
        ''' </summary>
        ''' <returns></returns>
        Public Function Gain() As Single?
            Dim value = values("gain")
            If value Is Nothing Then Return Nothing

            ' DirectCast needs the stored value to be exactly Single; other numeric types raise
            ' InvalidCastException.
            Return DirectCast(value, Single)
        End Function

        ''' <summary>
        ''' Beam Name
        ''' </summary>
        ''' <returns></returns>
        Public Function Name() As String
            Dim value = values("beam_name")
            If value Is Nothing Then
                Return Nothing
            Else
                ' CStr turns a non-string stored value, such as a number, into text instead of
                ' throwing.
                Return CStr(value)
            End If
        End Function

        ''' <summary>
        ''' Return true if the co-polar beam is defined as an ellipse
        ''' </summary>
        ''' <returns></returns>
        Public Function IsEllipseCO() As Boolean
            ' An ellipse needs all eight values; if any one is missing the beam is not treated as
            ' an ellipse. ToEllipseCO depends on this check before it copies the nullable values.
            If Boresight() Is Nothing Then Return False
            If Ellipse_MinorAxis() Is Nothing Then Return False
            If Ellipse_MajorAxis() Is Nothing Then Return False
            If Ellipse_Orientation() Is Nothing Then Return False
            If Ellipse_RotError() Is Nothing Then Return False
            If Ellipse_PntError() Is Nothing Then Return False
            If Ellipse_Beamlet() Is Nothing Then Return False
            If CoPolarRadiationPatternCode() Is Nothing Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Return true if the cross-polar beam is defined as an ellipse
        ''' </summary>
        ''' <returns></returns>
        Public Function IsEllipseX() As Boolean
            ' Same checks as IsEllipseCO, except the last one uses the cross-polar pattern code
            ' instead of the co-polar one.
            If Boresight() Is Nothing Then Return False
            If Ellipse_MinorAxis() Is Nothing Then Return False
            If Ellipse_MajorAxis() Is Nothing Then Return False
            If Ellipse_Orientation() Is Nothing Then Return False
            If Ellipse_RotError() Is Nothing Then Return False
            If Ellipse_PntError() Is Nothing Then Return False
            If Ellipse_Beamlet() Is Nothing Then Return False
            If CrossPolarRadiationPatternCode() Is Nothing Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Return the Ellipse Beam from the Beam Data (if Ellipse Format is used)
        ''' </summary>
        ''' <returns></returns>
        Public Function ToEllipseCO(sat_pos As Single) As Antenna_SpaceStation.Custom
            ' Stops early unless every ellipse value is present, so each nullable value copied
            ' below already has a value.
            If Not (IsEllipseCO()) Then Return Nothing

            ' The antenna-type reference table must be loaded to turn the numeric pattern id into
            ' a pattern name; without it no beam is built.
            If ITU_REFDB_ANT_TYPE Is Nothing Then Return Nothing

            ' Finds the reference row whose pattern_id equals this beam's co-polar pattern code.
            Dim rowPattern = ITU_REFDB_ANT_TYPE.LookupFromKey(Of Integer)("pattern_id", CoPolarRadiationPatternCode())
            ' A missing row, or a row without apl_name, gives Nothing rather than a beam with no
            ' pattern name.
            If rowPattern Is Nothing OrElse Not rowPattern.ContainsKey("apl_name") Then
                Return Nothing
            End If

            ' The returned custom antenna holds only the contour data built below.
            Dim newBeam As New Antenna_SpaceStation.Custom

            ' Data
            Dim newEllipse As New GIMS.Contour_Data
            Dim el As New GIMS.Elements.Ellipse
            ' Boresight supplies the ellipse centre as longitude (X) and latitude (Y).
            el.centre = Boresight()
            el.minor = Ellipse_MinorAxis()
            el.major = Ellipse_MajorAxis()
            el.orientation = Ellipse_Orientation()
            el.rotation_error = Ellipse_RotError()
            el.pointing_error = Ellipse_PntError()
            el.beamlet = Ellipse_Beamlet()
            ' The ellipse stores the pattern name from the reference table, not the numeric id.
            el.pattern_code = rowPattern("apl_name").ToString

            ' The satellite position comes from the caller; it is not stored in this beam's row.
            newEllipse.sat_pos = sat_pos
            ' The contour type is always CF for a beam built from ellipse values.
            newEllipse.typ = GIMS.contourType.CF
            newEllipse.ellipse = el

            newBeam.Data = newEllipse

            Return newBeam
        End Function

        ''' <summary>
        ''' Return the Ellipse Beam from the Beam Data (if Ellipse Format is used)
        ''' </summary>
        ''' <returns></returns>
        Public Function ToEllipseX(sat_pos As Single) As Antenna_SpaceStation.Custom
            ' Same steps as ToEllipseCO, using the cross-polar check and pattern code instead.
            If Not (IsEllipseX()) Then Return Nothing

            If ITU_REFDB_ANT_TYPE Is Nothing Then Return Nothing

            ' Looks up the reference pattern row by the cross-polar pattern code.
            Dim rowPattern = ITU_REFDB_ANT_TYPE.LookupFromKey(Of Integer)("pattern_id", CrossPolarRadiationPatternCode())
            If rowPattern Is Nothing OrElse Not rowPattern.ContainsKey("apl_name") Then
                Return Nothing
            End If

            Dim newBeam As New Antenna_SpaceStation.Custom

            ' Data
            Dim newEllipse As New GIMS.Contour_Data
            Dim el As New GIMS.Elements.Ellipse
            el.centre = Boresight()
            el.minor = Ellipse_MinorAxis()
            el.major = Ellipse_MajorAxis()
            el.orientation = Ellipse_Orientation()
            el.rotation_error = Ellipse_RotError()
            el.pointing_error = Ellipse_PntError()
            el.beamlet = Ellipse_Beamlet()
            el.pattern_code = rowPattern("apl_name").ToString

            newEllipse.sat_pos = sat_pos
            newEllipse.typ = GIMS.contourType.CF
            newEllipse.ellipse = el

            newBeam.Data = newEllipse

            Return newBeam
        End Function

        ''' <summary>
        ''' Co Polar Radiation Pattern Code
        ''' </summary>
        ''' <returns></returns>
        Public Function CoPolarRadiationPatternCode() As Integer?
            ' The co-polar pattern code is read from pattern_id; ToEllipseCO uses it to look up
            ' the pattern name.
            Dim value = values("pattern_id")
            If value Is Nothing Then Return Nothing

            Return CType(value, Integer)
        End Function

        ''' <summary>
        ''' Cross Polar Radiation Pattern Code
        ''' </summary>
        ''' <returns></returns>
        Public Function CrossPolarRadiationPatternCode() As Integer?
            Return Nothing
        End Function

        ''' <summary>
        ''' Return the Boresight Point
        ''' </summary>
        ''' <returns></returns>
        Public Function Boresight() As PointF?
            ' Both coordinates must be present; if either is missing there is no boresight, and
            ' IsEllipseCO then returns False.
            Dim [Long] As Object = values("bore_long")
            Dim Lat As Object = values("bore_lat")
            If [Long] Is Nothing OrElse Lat Is Nothing Then Return Nothing

            ' Builds the point with longitude as X and latitude as Y; CType converts each value to
            ' Single.
            Return New PointF(CType([Long], Single), CType(Lat, Single))
        End Function

        ''' <summary>
        ''' Ellipse Major Axis
        ''' </summary>
        ''' <returns></returns>
        Public Function Ellipse_MajorAxis() As Single?
            Dim value = values("maj_axis")
            If value Is Nothing Then Return Nothing

            ' DirectCast needs the stored value to be exactly Single, here and in
            ' Ellipse_MinorAxis; another numeric type throws InvalidCastException, even inside
            ' IsEllipseCO.
            Return DirectCast(value, Single)
        End Function

        ''' <summary>
        ''' Ellipse Minor Axis
        ''' </summary>
        ''' <returns></returns>
        Public Function Ellipse_MinorAxis() As Single?
            Dim value = values("min_axis")
            If value Is Nothing Then Return Nothing

            Return DirectCast(value, Single)
        End Function

    End Class

End Class
