' Wraps one filing's beam, earth station antenna and group records as typed accessors over column
' codes held in the inherited values store, turning a null entry into Nothing, None, False or an
' empty string depending on the accessor. An EarthStationAntennaData owns a list of GroupData, and
' each group owns lists of child records such as frequencies, findings and service classes that
' are filled from outside this code. Frequencies flow upward: each group turns its FrequencyData
' items into one Frequencies set, and the antenna unions the sets of all its groups. Single-letter
' and two-letter codes in the findings, polarisation and direction columns are decoded into enums,
' and shared overloads let callers apply the same decoding to raw values. Two EnumConverter
' subclasses supply readable text for the direction and polarisation enums.
Imports System.ComponentModel
Imports ZendaDor.SQL
Imports ZendaDor.SQL.Search

Partial Public Class FilingData

    Partial Public Class BeamData : Inherits Data

        ''' <summary>
        ''' Gives typEmissionDirection readable text through the TypeConverter attribute on the
        ''' enum, so anything using TypeDescriptor, such as a property grid, shows and accepts these
        ''' labels.
        ''' </summary>
        Public Class DirectionTypeConverter
            Inherits EnumConverter

            Public Sub New()
                MyBase.New(GetType(typEmissionDirection))
            End Sub
            Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object

                ' Only enum-to-string conversions are handled here; every other target type or
                ' value type falls through to EnumConverter.
                If destinationType Is GetType(String) AndAlso TypeOf value Is typEmissionDirection Then
                    Select Case DirectCast(value, typEmissionDirection)
                        Case typEmissionDirection.Downlink
                            Return "Downlink"
                        Case typEmissionDirection.Uplink
                            Return "Uplink"
                        Case typEmissionDirection.None
                            Return "(none)"
                    End Select
                End If
                ' Also reached for an enum value outside the three cases, letting the base
                ' converter produce its default text.
                Return MyBase.ConvertTo(context, culture, value, destinationType)

            End Function
            ''' <summary>
            ''' Exact, case-sensitive inverse of ConvertTo, so each label it produces converts back
            ''' to the same member; any other text is passed to EnumConverter.
            ''' </summary>
            Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object

                If TypeOf value Is String Then
                    Select Case DirectCast(value, String)
                        Case "Downlink"
                            Return typEmissionDirection.Downlink
                        Case "Uplink"
                            Return typEmissionDirection.Uplink
                        Case "(none)"
                            Return typEmissionDirection.None
                    End Select
                End If
                Return MyBase.ConvertFrom(context, culture, value)

            End Function

        End Class

        <TypeConverter(GetType(DirectionTypeConverter))>
        Public Enum typEmissionDirection As Byte
            None = 0
            Uplink = 1
            Downlink = 2
        End Enum

        ''' <summary>
        ''' The four ellipse accessors use DirectCast, so the stored object must already be a boxed
        ''' Single; a boxed Double or a string would throw instead of converting.
        ''' </summary>
        Public Function Ellipse_Orientation() As Single?

            Dim obj = values.Item("orient")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Single)

        End Function
        Public Function Ellipse_Beamlet() As Single?

            Dim obj = values.Item("beamlet")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Single)

        End Function
        Public Function Ellipse_RotError() As Single?

            Dim obj = values.Item("rot_acc")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Single)

        End Function
        Public Function Ellipse_PntError() As Single?

            Dim obj = values.Item("pnt_acc")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Single)

        End Function
    End Class
    ''' <summary>
    ''' Holds one earth station antenna row plus the groups that belong to it, which are added to
    ''' Groups after construction.
    ''' </summary>
    <Serializable>
    Public Class EarthStationAntennaData : Inherits Data

        Public Groups As New List(Of GroupData)

        ''' <summary>
        ''' Builds the select-list expression for every column of the e_ant table alias, for use
        ''' when this record type is queried.
        ''' </summary>
        Public Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[e_ant].*", typExpression.typString)
        End Function
        ''' <summary>
        ''' The accessors below read values, which this class never assigns itself; the row and
        ''' columns are handed to the Data base constructor.
        ''' </summary>
        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub
        ''' <summary>
        ''' Joins notice id, emission/reception code and beam name with "|", giving the same layout
        ''' as GroupData.BeamLink, so a group can be matched to its antenna by comparing those two
        ''' strings, for example "123|E|B1".
        ''' </summary>
        Public Overrides Function Key() As String
            Dim result As New List(Of String) From {
                values.Item("ntc_id").ToString,
                values.Item("emi_rcp").ToString,
                values.Item("beam_name").ToString
            }
            Return Join(result.ToArray, "|")
        End Function
        ''' <summary>
        ''' Shows the E or R code followed by the beam name, for example "E, B1"; a null name adds
        ''' an empty entry after the comma.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim result As New List(Of String) From {
                values.Item("emi_rcp").ToString,
                Name()
                                                    }
            Return Join(result.ToArray, ", ")
        End Function
        ''' <summary>
        ''' Starts from an empty set and unions each group's merged frequencies in turn, so an
        ''' antenna with no groups yields an empty Frequencies rather than Nothing.
        ''' </summary>
        Public Function ToFrequencies() As Frequencies

            Dim result As New Frequencies

            For Each group In Groups
                result = result.Union(group.ToFrequencies)
            Next

            Return result

        End Function
        ''' <summary>
        ''' Maps the stored code case-sensitively with no trimming: "E" gives Uplink, "R" gives
        ''' Downlink, a null entry gives None, and any other text such as "e" or "" throws.
        ''' </summary>
        Public Function EmissionDirection() As BeamData.typEmissionDirection

            Dim obj = values.Item("emi_rcp")
            If obj Is Nothing Then Return BeamData.typEmissionDirection.None

            Select Case obj.ToString
                Case "E"
                    Return BeamData.typEmissionDirection.Uplink
                Case "R"
                    Return BeamData.typEmissionDirection.Downlink
                Case Else
                    Throw New System.Exception("Emission direction not known")
            End Select

        End Function
        ''' <summary>
        ''' Gain must be stored as a boxed Single because of the DirectCast; the two pattern codes
        ''' below use CInt, which also accepts other numeric types and numeric strings.
        ''' </summary>
        Public Function Gain() As Single?

            Dim obj = values.Item("gain")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Single)

        End Function
        Public Function Name() As String

            Dim obj = values.Item("beam_name")
            If obj Is Nothing Then Return Nothing

            Return CStr(obj)

        End Function
        Public Function CoPolarRadiationPatternCode() As Integer?

            Dim obj = values.Item("pattern_id")
            If obj Is Nothing Then Return Nothing

            Return CInt(obj)

        End Function
        Public Function CrossPolarRadiationPatternCode() As Integer?

            Dim obj = values.Item("pattern_id_x")
            If obj Is Nothing Then Return Nothing

            Return CInt(obj)

        End Function
    End Class
    <Serializable>
    Partial Public Class GroupData : Inherits Data

        Partial Public Class PolarisationTypeConverter
            Inherits EnumConverter

            Public Sub New()
                MyBase.New(GetType(typPolarisation))
            End Sub
            Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object

                If destinationType Is GetType(String) AndAlso TypeOf value Is typPolarisation Then
                    Select Case DirectCast(value, typPolarisation)
                        Case typPolarisation.Dual
                            Return "Dual"
                        Case typPolarisation.HorizonalLinear
                            Return "Horizontal Linear"
                        Case typPolarisation.LeftHandCircular
                            Return "Left Hand Circular"
                        Case typPolarisation.LeftHandSlant
                            Return "Left Hand Slant"
                        Case typPolarisation.Linear
                            Return "Linear"
                        Case typPolarisation.Mixed
                            Return "Mixed"
                        Case typPolarisation.None
                            Return "(none)"
                        Case typPolarisation.RightHandCircular
                            Return "Right Hand Circular"
                        Case typPolarisation.RightHandSlant
                            Return "Right Hand Slant"
                        Case typPolarisation.VerticalLinear
                            Return "Vertical Linear"
                    End Select
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)

            End Function
        End Class

        ''' <summary>
        ''' Child lists are created empty and filled from outside; the helpers below only read them.
        ''' </summary>
        Public Findings As New List(Of FindingsData)
        Public Frequencies As New List(Of FrequencyData)
        Public AssociatedEarthStations As New List(Of AssociatedEarthStationData)
        Public AssociatedSpaceStations As New List(Of AssociatedSpaceStationData)
        Public Emissions As New List(Of EmissionData)
        Public ServiceClasses As New List(Of ServiceClassData)
        Public CoordinationInformation As New List(Of CoordinationInformationData)

        ''' <summary>
        ''' Same pattern as the antenna's OutputFields, selecting every column of the grp table
        ''' alias.
        ''' </summary>
        Public Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[grp].*", typExpression.typString)
        End Function
        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub
        ''' <summary>
        ''' Prints the group id, or "(none)" when the row has no grp_id value.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Not GroupID.HasValue Then Return "(none)"
            Return GroupID.Value.ToString
        End Function
        Public Overrides Function Key() As String
            Return values.Item("grp_id").ToString
        End Function
        ''' <summary>
        ''' Produces ntc_id|emi_rcp|beam_name in the same order and separator as
        ''' EarthStationAntennaData.Key, which is how a group points back to its antenna.
        ''' </summary>
        Public Function BeamLink() As String
            Dim result As New List(Of String) From {
                 values.Item("ntc_id").ToString,
                 values.Item("emi_rcp").ToString,
                 values.Item("beam_name").ToString
                 }

            Return Join(result.ToArray, "|")
        End Function
        ''' <summary>
        ''' The local list named values hides the inherited values field inside this method; each
        ''' FrequencyData is converted with ToFreq and the list is passed on with blnMerge, which
        ''' defaults to True.
        ''' </summary>
        Public Function ToFrequencies(Optional blnMerge As Boolean = True) As Frequencies

            Dim values As New List(Of Frequency)
            For Each item In Me.Frequencies
                values.Add(item.ToFreq)
            Next

            Return New Frequencies(values, blnMerge, 0L)

        End Function
        ''' <summary>
        ''' The HashSet drops duplicates, so two service class rows with the same class of station
        ''' contribute one entry.
        ''' </summary>
        Public Function ServiceClassList() As HashSet(Of String)

            Dim result As New HashSet(Of String)

            For Each serviceclass In ServiceClasses
                result.Add(serviceclass.ClassOfStation)
            Next

            Return result

        End Function
        Public Function ServiceClassTypeList() As HashSet(Of ZendaDor.FilingData.ServiceClassData.typClass)

            Dim result As New HashSet(Of ZendaDor.FilingData.ServiceClassData.typClass)

            For Each serviceclass In ServiceClasses
                result.Add(serviceclass.ClassType)
            Next

            Return result

        End Function
        ''' <summary>
        ''' Instance form reads polar_type and delegates to the shared overload so raw column values
        ''' can be decoded the same way elsewhere.
        ''' </summary>
        Public Function PolarizationType() As typPolarisation
            Return PolarisationType(values.Item("polar_type"))
        End Function
        ''' <summary>
        ''' Trims before matching, so "CR " still gives RightHandCircular; a null object gives None
        ''' while any unmatched code, including an empty string, gives Unknown.
        ''' </summary>
        Public Shared Function PolarisationType(obj As Object) As typPolarisation

            If obj Is Nothing Then Return typPolarisation.None

            Select Case Trim(obj.ToString)
                Case "H"
                    Return typPolarisation.HorizonalLinear
                Case "V"
                    Return typPolarisation.VerticalLinear
                Case "SR"
                    Return typPolarisation.RightHandSlant
                Case "SL"
                    Return typPolarisation.LeftHandSlant
                Case "CR"
                    Return typPolarisation.RightHandCircular
                Case "CL"
                    Return typPolarisation.LeftHandCircular
                Case "D"
                    Return typPolarisation.Dual
                Case "M"
                    Return typPolarisation.Mixed
                Case "L"
                    Return typPolarisation.Linear
                Case Else
                    Return typPolarisation.Unknown
            End Select

        End Function
        Public Function PolarizationAngle() As Single?

            Dim obj = values.Item("polar_ang")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Single)

        End Function
        Public Function ServiceAreaNumber() As Integer?

            Dim obj = values.Item("area_no")
            If obj Is Nothing Then Return Nothing

            Return CInt(obj)

        End Function
        ''' <summary>
        ''' Unlike ServiceAreaNumber's CInt, DirectCast here needs the stored value to be a boxed
        ''' Integer exactly.
        ''' </summary>
        Public Function NoiseTemperature() As Integer?

            Dim obj = values.Item("noise_t")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Integer)

        End Function
        ''' <summary>
        ''' Only an exact uppercase "Y" counts as True; "y", "N" or a null entry all give False.
        ''' </summary>
        Public Function PeriodForCommentNotReOpened() As Boolean

            Dim obj = values.Item("f_no_comment")
            If obj Is Nothing Then Return False

            Select Case CStr(obj)
                Case "Y"
                    Return True
                Case Else
                    Return False
            End Select

        End Function
        Public Function FindingsConformityWithRR() As typFindingsConformityWithRR
            Return FindingsConformityWithRR(values.Item("fdg_reg"))
        End Function
        ''' <summary>
        ''' The object is converted to String implicitly, and a code must match exactly, including
        ''' the trailing dash; "A-" is Favourable, while "A" or "a-" falls to Other.
        ''' </summary>
        Public Shared Function FindingsConformityWithRR(obj As Object) As typFindingsConformityWithRR
            If obj Is Nothing Then Return typFindingsConformityWithRR.None
            Dim str As String = obj
            Select Case str
                Case "A-"
                    Return typFindingsConformityWithRR.Favourable
                Case "B-"
                    Return typFindingsConformityWithRR.QualifiedFavourable
                Case "N-"
                    Return typFindingsConformityWithRR.Unfavourable
                Case Else
                    Return typFindingsConformityWithRR.Other
            End Select
        End Function
        ''' <summary>
        ''' Each letter present anywhere in fdg_observ sets its own flag, independent of position or
        ''' repetition, so "SB" and "BSB" both give remarkB Or remarkS; matching is case-sensitive
        ''' and unlisted letters are ignored.
        ''' </summary>
        Public Function FindingsRemark() As typFindingsRemark

            Dim obj = values.Item("fdg_observ")
            If obj Is Nothing Then Return typFindingsRemark.None

            Dim result As typFindingsRemark = typFindingsRemark.None

            Dim str As String = obj
            If str.Contains("B") Then result = result Or typFindingsRemark.remarkB
            If str.Contains("C") Then result = result Or typFindingsRemark.remarkC
            If str.Contains("H") Then result = result Or typFindingsRemark.remarkH
            If str.Contains("K") Then result = result Or typFindingsRemark.remarkK
            If str.Contains("P") Then result = result Or typFindingsRemark.remarkP
            If str.Contains("R") Then result = result Or typFindingsRemark.remarkR
            If str.Contains("S") Then result = result Or typFindingsRemark.remarkS
            If str.Contains("T") Then result = result Or typFindingsRemark.remarkT
            If str.Contains("Y") Then result = result Or typFindingsRemark.remarkY

            Return result

        End Function
        Public Function IsSecondaryService() As Boolean
            Return IsSecondaryService(FindingsRemark)
        End Function
        ''' <summary>
        ''' HasFlag tests the remarkS bit alone, so any remark string containing "S", such as "KS",
        ''' counts as secondary.
        ''' </summary>
        Public Shared Function IsSecondaryService(obj As typFindingsRemark) As Boolean
            Return obj.HasFlag(typFindingsRemark.remarkS)
        End Function
        Public Function IsSubjectToCoordination() As Boolean
            Return IsSubjectToCoordination(FindingsRemark)
        End Function
        ''' <summary>
        ''' Uppercases the f_no_intfr text first, so "y" and "Y" both return True; an empty string
        ''' from a null entry returns False.
        ''' </summary>
        Public Function Is4_4() As Boolean
            Select Case UCase(No4_4)
                Case "Y"
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        ''' <summary>
        ''' obj = (obj Or flag) holds exactly when that flag's bits are already set, so any remark
        ''' set containing K or H returns False; for example "BK" gives False and "BS" gives True.
        ''' </summary>
        Public Shared Function IsSubjectToCoordination(obj As typFindingsRemark) As Boolean
            If obj = (obj Or typFindingsRemark.remarkK) Then Return False
            If obj = (obj Or typFindingsRemark.remarkH) Then Return False
            Return True
        End Function
        Public Function Favourable() As Boolean
            ' Calls the parameterless FindingsConformityWithRR, which decodes fdg_reg, and passes
            ' the result to the shared overload.
            Return Favourable(FindingsConformityWithRR)
        End Function
        ''' <summary>
        ''' Compares underlying enum values, so True is returned for every member whose value is
        ''' lower than Unfavourable; which members those are follows from the order the enum
        ''' declares them in.
        ''' </summary>
        Public Shared Function Favourable(typ As typFindingsConformityWithRR) As Boolean
            Select Case typ
                Case < typFindingsConformityWithRR.Unfavourable
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        Public Function GroupID() As Integer?

            Dim obj = values.Item("grp_id")
            If obj Is Nothing Then Return Nothing

            Return CInt(obj)

        End Function
        Public Function RegulatoryDateOfReceipt() As DateTime?

            Dim obj = values.Item("d_prot_eff")
            If obj Is Nothing Then Return Nothing

            Return CDate(obj)

        End Function
        Public Function RegulatoryDateLimit() As DateTime?

            Dim obj = values.Item("d_reg_limit")
            If obj Is Nothing Then Return Nothing

            Return CDate(obj)

        End Function
        Public Function DateofReceipt() As DateTime?

            Dim obj = values.Item("d_rcv")
            If obj Is Nothing Then Return Nothing

            Return CDate(obj)

        End Function
        ''' <summary>
        ''' Unlike the other date accessors, this one first checks ContainsKey, so a result set
        ''' without the d_rcv_start column returns Nothing instead of looking up a key that is not
        ''' there.
        ''' </summary>
        Public Function DateofReceiptofAPI() As Date?

            If Not values.ContainsKey("d_rcv_start") Then Return Nothing

            Dim obj = values.Item("d_rcv_start")
            If obj Is Nothing Then Return Nothing

            Return CDate(obj)

        End Function
        ''' <summary>
        ''' A null entry becomes an empty string, so callers can compare the provision text without
        ''' a null check; the stored object is converted to String implicitly.
        ''' </summary>
        Public Function Provision() As String

            Dim obj = values.Item("prov")
            If obj Is Nothing Then Return ""

            Return obj

        End Function
        ''' <summary>
        ''' Compares regulatory receipt dates: False when this group has no date, False when both
        ''' have dates and the other group's is earlier, otherwise True, which includes equal dates
        ''' and an undated other group; for example this one dated 1 March against another dated 5
        ''' March returns True.
        ''' </summary>
        Public Function HasPriority(ByVal group As GroupData) As Boolean

            Dim first As DateTime? = RegulatoryDateOfReceipt()
            Dim second As DateTime? = group.RegulatoryDateOfReceipt()

            If Not first.HasValue Then
                Return False
            ElseIf first.HasValue AndAlso second.HasValue AndAlso second.Value < first.Value Then
                'do not exchange as in case of application working the second.value may be null
                Return False
            Else
                Return True
            End If

        End Function
        Public Function IFICDate() As Date?

            Dim obj = values.Item("d_wic")
            If obj Is Nothing Then Return Nothing

            Return CDate(obj)

        End Function
        Public Function MaxPeakPower() As Single?

            Dim obj = values.Item("pwr_max")
            If obj Is Nothing Then Return Nothing

            Return DirectCast(obj, Single)

        End Function
        ''' <summary>
        ''' Parses the text form, so a non-integer value such as "12.5" or "" gives Nothing rather
        ''' than throwing as CInt would.
        ''' </summary>
        Public Function ContiguousBandwidth() As Integer?

            Dim obj = values.Item("bdwdth_aggr")
            If obj Is Nothing Then Return Nothing

            Dim i As Integer
            If Integer.TryParse(obj.ToString, i) = True Then Return i
            Return Nothing

        End Function
        Public Function OperatingAgency() As Integer?

            Dim obj = values.Item("op_agcy")
            If obj Is Nothing Then Return Nothing

            Return CInt(obj)

        End Function
        ''' <summary>
        ''' Returns the raw f_no_intfr text, or an empty string when null; Is4_4 interprets it.
        ''' </summary>
        Public Function No4_4() As String

            Dim obj = values.Item("f_no_intfr")
            If obj Is Nothing Then Return ""

            Return obj

        End Function

    End Class

End Class
