' Nested pieces of FilingData that turn satellite filing table rows into typed objects and give
' readable text for their coded enums. The TypeConverter subclasses map exact display labels to
' and from enum members and pass anything unmatched to EnumConverter. FindingsData,
' CoordinationInformationData and ServiceClassData each wrap one row through the base Data
' constructor and read columns by name from the inherited values lookup. Each one also offers a
' shared OutputFields expression that selects every column of its table, and a Key that joins its
' identifying columns with "|". ServiceClassData adds a mapping from station class codes to
' typClass, and ClassTypeConverter gives each typClass its display text.
Imports System.ComponentModel
Imports System.Data.Odbc
Imports System.Globalization
Imports System.Net.Http
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class FilingData

#Region " Subclasses "

    Partial Public Class GroupData
        Inherits Data

        Partial Public Class PolarisationTypeConverter
            Inherits EnumConverter

            ''' <summary>
            ''' Turns display labels back into typPolarisation. For example, "Horizontal Linear"
            ''' gives HorizonalLinear. Unknown has no label here, so "Unknown" falls through to the
            ''' base converter, which parses enum member names.
            ''' </summary>
            Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object

                If TypeOf value Is String Then

                    ' Matching is exact and case-sensitive with no trimming, so "vertical linear"
                    ' or "Dual " is not matched here and goes to the base converter.
                    Select Case DirectCast(value, String)
                        Case "(none)" : Return FilingData.GroupData.typPolarisation.None
                        Case "Horizontal Linear" : Return FilingData.GroupData.typPolarisation.HorizonalLinear
                        Case "Vertical Linear" : Return FilingData.GroupData.typPolarisation.VerticalLinear
                        Case "Right Hand Slant" : Return FilingData.GroupData.typPolarisation.RightHandSlant
                        Case "Left Hand Slant" : Return FilingData.GroupData.typPolarisation.LeftHandSlant
                        Case "Right Hand Circular" : Return FilingData.GroupData.typPolarisation.RightHandCircular
                        Case "Left Hand Circular" : Return FilingData.GroupData.typPolarisation.LeftHandCircular
                        Case "Dual" : Return FilingData.GroupData.typPolarisation.Dual
                        Case "Mixed" : Return FilingData.GroupData.typPolarisation.Mixed
                        Case "Linear" : Return FilingData.GroupData.typPolarisation.Linear
                    End Select
                End If

                ' Non-string values and strings that match no label are handled by EnumConverter.
                Return MyBase.ConvertFrom(context, culture, value)
            End Function
        End Class

        ''' <summary>
        ''' Two-way converter for typFindingsConformityWithRR. ConvertTo and ConvertFrom use the
        ''' same five labels so a value survives a round trip. For example, QualifiedFavourable
        ''' becomes "Qualified Favourable" and that label parses back to QualifiedFavourable.
        ''' Changing a label in one method without the other breaks the round trip.
        ''' </summary>
        Public Class FindingsConformityWithRRTypeConverter
            Inherits EnumConverter

            ''' <summary>
            ''' Gives the base converter the enum type it needs for every fallback conversion.
            ''' </summary>
            Sub New()
                MyBase.New(GetType(FilingData.GroupData.typFindingsConformityWithRR))
            End Sub

            ''' <summary>
            ''' Only conversion to String is customised. Every other destination type goes straight
            ''' to the base converter.
            ''' </summary>
            Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If destinationType Is GetType(String) Then

                    If TypeOf value Is FilingData.GroupData.typFindingsConformityWithRR Then
                        With DirectCast(value, FilingData.GroupData.typFindingsConformityWithRR)
                            Select Case DirectCast(value, FilingData.GroupData.typFindingsConformityWithRR)
                                Case FilingData.GroupData.typFindingsConformityWithRR.Favourable : Return "Favourable"
                                Case FilingData.GroupData.typFindingsConformityWithRR.None : Return "(none)"
                                Case FilingData.GroupData.typFindingsConformityWithRR.Other : Return "Other"
                                Case FilingData.GroupData.typFindingsConformityWithRR.QualifiedFavourable : Return "Qualified Favourable"
                                Case FilingData.GroupData.typFindingsConformityWithRR.Unfavourable : Return "Unfavourable"
                            End Select
                        End With
                    End If

                End If

                ' Reached for non-string destinations and for any value not named in the Select,
                ' such as a Byte outside the five defined members.
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            ''' <summary>
            ''' Reverse of ConvertTo. The label must match exactly, so "favourable" is passed to the
            ''' base converter instead.
            ''' </summary>
            Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object

                If TypeOf value Is String Then

                    Select Case DirectCast(value, String)
                        Case "Favourable" : Return FilingData.GroupData.typFindingsConformityWithRR.Favourable
                        Case "(none)" : Return FilingData.GroupData.typFindingsConformityWithRR.None
                        Case "Other" : Return FilingData.GroupData.typFindingsConformityWithRR.Other
                        Case "Qualified Favourable" : Return FilingData.GroupData.typFindingsConformityWithRR.QualifiedFavourable
                        Case "Unfavourable" : Return FilingData.GroupData.typFindingsConformityWithRR.Unfavourable
                    End Select
                End If

                Return MyBase.ConvertFrom(context, culture, value)
            End Function
        End Class

        ''' <summary>
        ''' Backed by Byte, and the members take 0 to 4 in declaration order. None is 0 and is
        ''' therefore the default value of the type.
        ''' </summary>
        <TypeConverter(GetType(FindingsConformityWithRRTypeConverter))> Public Enum typFindingsConformityWithRR As Byte
            None
            Favourable
            QualifiedFavourable
            Unfavourable
            Other
        End Enum

        ''' <summary>
        ''' Flags enum where each remark is a separate bit, so several remarks combine into one
        ''' value. For example, remarkB Or remarkH = 5, and None = 0 means no remark is set. remarkY
        ''' = 256 is past the Byte range, so this enum keeps the default Integer base, unlike its
        ''' neighbours.
        ''' </summary>
        <Flags()> Public Enum typFindingsRemark
            None = 0
            remarkB = 1
            remarkC = 2
            remarkH = 4
            remarkK = 8
            remarkP = 16
            remarkR = 32
            remarkS = 64
            remarkT = 128
            remarkY = 256
        End Enum

        ''' <summary>
        ''' Backed by Byte, with values 0 to 10 in declaration order. Only Unknown (10) has no label
        ''' in PolarisationTypeConverter.
        ''' </summary>
        <TypeConverter(GetType(PolarisationTypeConverter))> Public Enum typPolarisation As Byte
            None
            HorizonalLinear
            VerticalLinear
            RightHandSlant
            LeftHandSlant
            RightHandCircular
            LeftHandCircular
            Dual
            Mixed
            Linear
            Unknown
        End Enum

    End Class

    ''' <summary>
    ''' Wraps one findings row. Each getter reads a column by name and returns Nothing when the
    ''' lookup yields Nothing.
    ''' </summary>
    <Serializable()>
    Public Class FindingsData
        Inherits Data

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Builds the search expression named "ALL", whose text selects every column of [fdg_ref].
        ''' </summary>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[fdg_ref].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' Identifies a finding by group and sequence. For example, grp_id 123 and seq_no 2 give
        ''' "123|2".
        ''' </summary>
        Public Overrides Function Key() As String
            Dim keys As New List(Of String)
            keys.Add(values("grp_id").ToString)
            keys.Add(values("seq_no").ToString)
            Return String.Join("|", keys.ToArray)
        End Function

        Public Function GroupLink() As String
            ' Returns the raw grp_id value, which VB converts implicitly to String. This is the
            ' link back to the owning group.
            If values("grp_id") Is Nothing Then Return Nothing Else Return values("grp_id")
        End Function

        Public Function FindingDate() As Date?
            Dim value As Object = values("d_fdg_rev")
            ' CDate converts the stored value. A missing value gives an empty Date? rather than a
            ' default date.
            If value Is Nothing Then Return Nothing Else Return CDate(value)
        End Function

        Public Function FindingType() As String
            Dim value As Object = values("d_type")
            ' Trims surrounding whitespace, so a padded code such as "AB  " comes back as "AB".
            If value Is Nothing Then Return Nothing Else Return CStr(value).Trim
        End Function

        Public Function Provision() As String
            Dim value As Object = values("fdg_prov")
            If value Is Nothing Then Return Nothing Else Return value
        End Function
    End Class

    ''' <summary>
    ''' Wraps one coordination provision row. The getters read columns by name and return Nothing
    ''' when the lookup yields Nothing.
    ''' </summary>
    <Serializable()>
    Public Class CoordinationInformationData
        Inherits Data

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Same pattern as FindingsData.OutputFields, but it selects every column of [provn].
        ''' </summary>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[provn].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' Needs four columns to be unique. For example, grp_id 5, coord_prov "X", agree_st "A" and
        ''' seq_no 1 give "5|X|A|1".
        ''' </summary>
        Public Overrides Function Key() As String
            Dim keys As New List(Of String)
            keys.Add(values("grp_id").ToString)
            keys.Add(values("coord_prov").ToString)
            keys.Add(values("agree_st").ToString)
            keys.Add(values("seq_no").ToString)
            Return String.Join("|", keys.ToArray)
        End Function

        Public Function GroupLink() As String
            If values("grp_id") Is Nothing Then Return Nothing Else Return values("grp_id")
        End Function

        Public Function Admin() As String
            Dim value As Object = values("adm")
            If value Is Nothing Then Return Nothing Else Return value
        End Function

        Public Function NetworkOrganisation() As String
            Dim value As Object = values("ntwk_org")
            If value Is Nothing Then Return Nothing Else Return value
        End Function

        ''' <summary>
        ''' Builds a "/" separated label. Admin is always added. Network organisation and country
        ''' are added only when VB's string comparison finds them different from "", and that
        ''' comparison treats Nothing as "", so Nothing is skipped too. For example, adm "F", empty
        ''' ntwk_org and ctry "G" give "F/G". String.Join treats a Nothing admin as empty, so that
        ''' case gives "/G". Each getter is called twice, once to test and once to add.
        ''' </summary>
        Public Function AdminAndNetworkOrganisationAndCountry() As String
            Dim list As New List(Of String)
            list.Add(Admin)
            If NetworkOrganisation() <> "" Then list.Add(NetworkOrganisation)
            If Country() <> "" Then list.Add(Country)

            Return String.Join("/", list.ToArray)
        End Function

        ''' <summary>
        ''' coord_prov is also the second part of Key.
        ''' </summary>
        Public Function Provision() As String
            Dim value As Object = values("coord_prov")
            If value Is Nothing Then Return Nothing Else Return value
        End Function

        ''' <summary>
        ''' agree_st is also the third part of Key.
        ''' </summary>
        Public Function AgreementCode() As String
            Dim value As Object = values("agree_st")
            If value Is Nothing Then Return Nothing Else Return value
        End Function

        Public Function StatusCode() As String
            Dim value As Object = values("coord_st")
            If value Is Nothing Then Return Nothing Else Return value
        End Function

        ''' <summary>
        ''' Read by AdminAndNetworkOrganisationAndCountry as its last, optional part.
        ''' </summary>
        Public Function Country() As String
            Dim value As Object = values("ctry")
            If value Is Nothing Then Return Nothing Else Return value
        End Function

    End Class

    <Serializable()>
    Partial Public Class ServiceClassData
        Inherits Data

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Same pattern as FindingsData.OutputFields, but it selects every column of [srv_cls].
        ''' </summary>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[srv_cls].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' Same key shape as FindingsData. For example, grp_id 7 and seq_no 3 give "7|3".
        ''' </summary>
        Public Overrides Function Key() As String
            Dim keys As New List(Of String)
            keys.Add(values("grp_id").ToString)
            keys.Add(values("seq_no").ToString)
            Return String.Join("|", keys.ToArray)
        End Function

        Public Function GroupLink() As String
            If values("grp_id") Is Nothing Then Return Nothing Else Return values("grp_id")
        End Function

        ''' <summary>
        ''' Unlike the other getters, this one returns "" rather than Nothing when the column is
        ''' missing. That means ClassType always receives a string.
        ''' </summary>
        Public Function ClassOfStation() As String
            Dim value As Object = values("stn_cls")
            If value Is Nothing Then Return "" Else Return value.ToString
        End Function

        ''' <summary>
        ''' Instance form that feeds this row's station class into the shared mapping.
        ''' </summary>
        Public Function ClassType() As FilingData.ServiceClassData.typClass
            Return ClassType(ClassOfStation)
        End Function

        ''' <summary>
        ''' Maps a two-letter class code exactly, with no case folding or trimming. For example,
        ''' "EC" gives FSS, while "ec", "EC " or "" give Other. Any code without a Case also gives
        ''' Other, so a new code needs its own Case here, and ClassTypeConverter needs a matching
        ''' label if it should display as more than "Other".
        ''' </summary>
        Public Shared Function ClassType(ByVal stnClass As String) As FilingData.ServiceClassData.typClass
            Select Case stnClass
                Case "E1" : Return FilingData.ServiceClassData.typClass.SpaceResearchActive
                Case "E2" : Return FilingData.ServiceClassData.typClass.SpaceResearchPassive
                Case "E3" : Return FilingData.ServiceClassData.typClass.EarthExplorationActive
                Case "E4" : Return FilingData.ServiceClassData.typClass.EarthExplorationPassive
                Case "E5" : Return FilingData.ServiceClassData.typClass.MSS_Aeronautical_R
                Case "E6" : Return FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR
                Case "EA" : Return FilingData.ServiceClassData.typClass.Amateur
                Case "EB" : Return FilingData.ServiceClassData.typClass.BSS_Sound
                Case "EC" : Return FilingData.ServiceClassData.typClass.FSS
                Case "ED" : Return FilingData.ServiceClassData.typClass.Space_Telecommand
                Case "EE" : Return FilingData.ServiceClassData.typClass.StandardFrequency
                Case "EF" : Return FilingData.ServiceClassData.typClass.RadioDetermination
                Case "EG" : Return FilingData.ServiceClassData.typClass.MSS_Maritime
                Case "EH" : Return FilingData.ServiceClassData.typClass.SpaceResearch
                Case "EI" : Return FilingData.ServiceClassData.typClass.MSS
                Case "EJ" : Return FilingData.ServiceClassData.typClass.MSS_Aeronautical
                Case "EK" : Return FilingData.ServiceClassData.typClass.Space_Tracking
                Case "EM" : Return FilingData.ServiceClassData.typClass.Metereological
                Case "EN" : Return FilingData.ServiceClassData.typClass.RadioNavigation
                Case "EO" : Return FilingData.ServiceClassData.typClass.AeronauticalRadionavigation
                Case "EQ" : Return FilingData.ServiceClassData.typClass.MaritimeRadionavigation
                Case "ER" : Return FilingData.ServiceClassData.typClass.Space_Telemetry
                Case "ES" : Return FilingData.ServiceClassData.typClass.InterSatellite
                Case "ET" : Return FilingData.ServiceClassData.typClass.SpaceOperations
                Case "EU" : Return FilingData.ServiceClassData.typClass.MSS_Land
                Case "EV" : Return FilingData.ServiceClassData.typClass.BSS_TV
                Case "EW" : Return FilingData.ServiceClassData.typClass.EarthExploration
                Case "EY" : Return FilingData.ServiceClassData.typClass.TimeSignal
                Case Else : Return FilingData.ServiceClassData.typClass.Other
            End Select
        End Function

        Partial Public Class ClassTypeConverter
            Inherits EnumConverter

            ''' <summary>
            ''' Gives the base converter the typClass type it needs for fallback conversions.
            ''' </summary>
            Sub New()
                MyBase.New(GetType(FilingData.ServiceClassData.typClass))
            End Sub

            ''' <summary>
            ''' Converts to display text only. For example, FSS becomes "Fixed Satellite Service".
            ''' This class defines no ConvertFrom, so these labels are not parsed back here and
            ''' string input is left to EnumConverter, which parses member names.
            ''' </summary>
            Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If destinationType Is GetType(String) Then

                    If TypeOf value Is FilingData.ServiceClassData.typClass Then
                        With DirectCast(value, FilingData.ServiceClassData.typClass)
                            Select Case DirectCast(value, FilingData.ServiceClassData.typClass)
                                Case FilingData.ServiceClassData.typClass.BSS_Sound : Return "Broadcasting Satellite Service (Sound)"
                                Case FilingData.ServiceClassData.typClass.BSS_TV : Return "Broadcasting Satellite Service (TV)"
                                Case FilingData.ServiceClassData.typClass.FSS : Return "Fixed Satellite Service"
                                Case FilingData.ServiceClassData.typClass.InterSatellite : Return "Inter-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.Metereological : Return "Meterological Satellite Service"
                                Case FilingData.ServiceClassData.typClass.MSS : Return "Mobile Satellite Service"
                                Case FilingData.ServiceClassData.typClass.MSS_Maritime : Return "Maritime Mobile Satellite Service"
                                Case FilingData.ServiceClassData.typClass.MSS_Aeronautical : Return "Aeronautical Mobile Satellite Service"
                                Case FilingData.ServiceClassData.typClass.MSS_Aeronautical_R : Return "Aeronautical Mobile Satellite Service (R)"
                                Case FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR : Return "Aeronautical Mobile Satellite Service (OR)"
                                Case FilingData.ServiceClassData.typClass.MSS_Land : Return "Land Mobile Satellite Service"
                                Case FilingData.ServiceClassData.typClass.SpaceOperations : Return "Space Operation Service"
                                Case FilingData.ServiceClassData.typClass.Space_Telecommand : Return "Space Telecommand"
                                Case FilingData.ServiceClassData.typClass.Space_Tracking : Return "Space Tracking"
                                Case FilingData.ServiceClassData.typClass.Space_Telemetry : Return "Space Telemetry"
                                Case FilingData.ServiceClassData.typClass.Amateur : Return "Amateur-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.StandardFrequency : Return "Standard Frequency-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.RadioDetermination : Return "Radiodetermination-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.SpaceResearch : Return "Space Research"
                                Case FilingData.ServiceClassData.typClass.RadioNavigation : Return "Radionavigation-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.AeronauticalRadionavigation : Return "Aeronautical Radionavigation-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.MaritimeRadionavigation : Return "Maritime Radionavigation-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.EarthExploration : Return "Earth Exploration-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.TimeSignal : Return "Time Signal-Satellite Service"
                                Case FilingData.ServiceClassData.typClass.SpaceResearchActive : Return "Space Research (active sensor)"
                                Case FilingData.ServiceClassData.typClass.SpaceResearchPassive : Return "Space Research (passive sensor)"
                                Case FilingData.ServiceClassData.typClass.EarthExplorationActive : Return "Earth Exploration-Satellite Service (active sensor)"
                                Case FilingData.ServiceClassData.typClass.EarthExplorationPassive : Return "Earth Exploration-Satellite Service (passive sensor)"
                                Case FilingData.ServiceClassData.typClass.Other : Return "Other"
                            End Select
                        End With
                    End If

                End If

                ' Non-string destinations and values named in no Case go to the base converter.
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

        End Class

    End Class
#End Region

End Class
