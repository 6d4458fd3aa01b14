' Wraps database result rows as dictionaries keyed by column name and gives typed, null-aware
' accessors for records read from the ap30b_ref_se, ap30b_ref_agg, ap30b_tr_res and emiss tables.
' Each subclass hands its row to the shared base constructor, which copies every column once,
' trims strings and turns DBNull into Nothing. The accessors then read only from that dictionary.
' Sorting and equality both go through the Key string that each subclass builds from its own
' identifying columns. OutputFields supplies the matching query column list, and the emission
' class also parses emission codes into a bandwidth and a carrier type.
Imports System.ComponentModel

Partial Public Class FilingData

    <Serializable()> Public Class Data
        Implements IComparable(Of Data)

        ''' <summary>
        ''' Holds every column of the source row, keyed by column name, with DBNull stored as
        ''' Nothing, so accessors test for Nothing rather than DBNull; reading a column the row did
        ''' not have raises KeyNotFoundException from the dictionary.
        ''' </summary>
        Public values As New Dictionary(Of String, Object)    ' contains all the fields returned from the query
        Public Tag As Object

        ''' <summary>
        ''' Leaves values empty, so any accessor or Key that reads a column has nothing to find
        ''' until values is filled by other code.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Strings are trimmed so padded text such as " 36M0G7W " is stored as "36M0G7W", which
        ''' matters because EmissionCode parsing reads characters at fixed positions.
        ''' </summary>
        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            '  fills the data from a date row
            For Each col As DataColumn In columns
                Dim val As Object = row.Item(col.ColumnName)
                If TypeOf val Is String Then
                    val = val.ToString.Trim
                End If
                ' Mapping DBNull to Nothing lets every accessor cover database nulls with a single
                ' Is Nothing check.
                If IsDBNull(val) Then
                    values.Add(col.ColumnName, Nothing)
                Else
                    values.Add(col.ColumnName, val)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The base returns Nothing; each subclass overrides it with its identifying column values
        ''' joined by "|", and CompareTo and Equals depend on that override.
        ''' </summary>
        Public Overridable Function Key() As String
            ' used to check for equality and for compare
            Return Nothing
        End Function

        Public Function CompareTo(ByVal other As Data) As Integer Implements IComparable(Of Data).CompareTo
            ' Keys are compared as text, not as numbers, so a key "10|1" sorts before "9|1" when a
            ' list of these records is sorted.
            Return Me.Key.CompareTo(other.Key)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Only the Key is compared and obj merely has to be some Data, so instances of two
            ' different subclasses with the same key string count as equal.
            If TypeOf obj Is Data AndAlso CType(obj, Data).Key = Me.Key Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

    Partial Public Class AssociatedSpaceStationData
        Inherits Data

        ''' <summary>
        ''' Byte-backed, so None is 0 and is the value of an unset field.
        ''' </summary>
        <TypeConverter(GetType(StationTypeConverter))>
        Public Enum typStationType As Byte
            None
            Geo
            NonGeo
            Unknown
        End Enum
    End Class

#Region "Addition"

    ''' <summary>
    ''' One row of ap30b_ref_se, identified by its grp_id_a and seq_pt pair.
    ''' </summary>
    <Serializable()> Public Class AP30BRefSEData
        Inherits Data

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            ' The text "[ap30b_ref_se].*" selects every column of that table, and the accessors
            ' below expect to find those columns in values.
            Return New SQL.Search.SQLExpression("ALL", "[ap30b_ref_se].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' For grp_id_a 123 and seq_pt 4 the key is "123|4".
        ''' </summary>
        Public Overrides Function Key() As String
            ' used to check for equality and for compare
            Return Join(New List(Of String) From {Me.values("grp_id_a").ToString, Me.values("seq_pt").ToString}.ToArray(), "|")
        End Function

        ''' <summary>
        ''' Builds exactly the same string as Key, from the same two columns in the same order.
        ''' </summary>
        Public Function AssociatedEarthStationLink() As String
            Return Join(New List(Of String) From {Me.values("grp_id_a").ToString, Me.values("seq_pt").ToString}.ToArray(), "|")
        End Function

        ''' <summary>
        ''' CType converts any numeric value or numeric text to Integer, so Short, Long or Decimal
        ''' columns are accepted, but a value outside Integer range throws OverflowException.
        ''' </summary>
        Public Function AffectedGroupID() As Integer?
            Dim grp_id As Object = Me.values("grp_id_a")
            If grp_id Is Nothing Then
                Return Nothing
            Else
                Return CType(grp_id, Integer)
            End If
        End Function

        Public Function InterfererGroupID() As Integer?
            Dim grp_id As Object = Me.values("grp_id_i")
            If grp_id Is Nothing Then
                Return Nothing
            Else
                Return CType(grp_id, Integer)
            End If
        End Function

        Public Function SequencePoint() As Integer?
            Dim seq As Object = Me.values("seq_pt")
            If seq Is Nothing Then
                Return Nothing
            Else
                Return CType(seq, Integer)
            End If
        End Function

        ''' <summary>
        ''' CType narrows a Double c2i value to Single, so precision beyond Single is dropped.
        ''' </summary>
        Public Function ReferenceSECI() As Single?
            Dim ci As Object = Me.values("c2i")
            If ci Is Nothing Then
                Return Nothing
            Else
                Return CType(ci, Single)
            End If
        End Function

    End Class

    <Serializable()> Public Class AP30BRefAggData
        Inherits Data

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[ap30b_ref_agg].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' Four columns form the key in this order, so grp_id_dn 5, grp_id_up 7, seq_pt 2 and
        ''' freq_band "A" give "5|7|2|A".
        ''' </summary>
        Public Overrides Function Key() As String
            ' used to check for equality and for compare
            Return Join(New List(Of String) From {Me.values("grp_id_dn").ToString, Me.values("grp_id_up").ToString, Me.values("seq_pt").ToString, Me.values("freq_band").ToString}.ToArray(), "|")
        End Function

        Public Function GroupID_Down() As Integer?
            Dim grp_id As Object = Me.values("grp_id_dn")
            If grp_id Is Nothing Then
                Return Nothing
            Else
                Return CType(grp_id, Integer)
            End If
        End Function

        Public Function GroupID_Up() As Integer?
            Dim grp_id As Object = Me.values("grp_id_up")
            If grp_id Is Nothing Then
                Return Nothing
            Else
                Return CType(grp_id, Integer)
            End If
        End Function

        Public Function SequencePoint() As Integer?
            Dim seq As Object = Me.values("seq_pt")
            If seq Is Nothing Then
                Return Nothing
            Else
                Return CType(seq, Integer)
            End If
        End Function

        Public Function ReferenceAggCI() As Single?
            Dim ci As Object = Me.values("c2i")
            If ci Is Nothing Then
                Return Nothing
            Else
                Return CType(ci, Single)
            End If
        End Function

        ''' <summary>
        ''' CType turns a non-string value into its text; string values already had surrounding
        ''' spaces trimmed by the base constructor.
        ''' </summary>
        Public Function FreqBand() As String
            Dim freq As Object = Me.values("freq_band")
            If freq Is Nothing Then
                Return Nothing
            Else
                Return CType(freq, String)
            End If
        End Function

    End Class

    <Serializable()> Public Class AP30BAnnex4ResultData
        Inherits Data

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[ap30b_tr_res].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' The key is ntc_id, freq_band, ntc_id_a and ntc_id_i joined by "|" in that order.
        ''' </summary>
        Public Overrides Function Key() As String
            ' used to check for equality and for compare
            Return Join(New List(Of String) From {Me.values("ntc_id").ToString, Me.values("freq_band").ToString, Me.values("ntc_id_a").ToString, Me.values("ntc_id_i").ToString}.ToArray(), "|")
        End Function

        Public Function AffectedNoticeID() As Integer?
            Dim ntc_id As Object = Me.values("ntc_id_a")
            If ntc_id Is Nothing Then
                Return Nothing
            Else
                Return CType(ntc_id, Integer)
            End If
        End Function

        Public Function InterfererNoticeID() As Integer?
            Dim ntc_id As Object = Me.values("ntc_id_i")
            If ntc_id Is Nothing Then
                Return Nothing
            Else
                Return CType(ntc_id, Integer)
            End If
        End Function


        Public Function FreqBand() As String
            Dim freq As Object = Me.values("freq_band")
            If freq Is Nothing Then
                Return Nothing
            Else
                Return CType(freq, String)
            End If
        End Function

        ''' <summary>
        ''' Unlike the CType accessors, this and the following degradation accessors use DirectCast,
        ''' which only unboxes a value that is already stored as Single; a column delivered as
        ''' Double or Decimal throws InvalidCastException instead of being converted.
        ''' </summary>
        Public Function AffectedPlanStatus() As Single?
            Dim plan_status As Object = Me.values("plan_status_a")
            If plan_status Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(plan_status, Single)
            End If
        End Function

        Public Function DegredationDownlinkTP() As Single?
            Dim se_dn_tp_degr_max As Object = Me.values("se_dn_tp_degr_max")
            If se_dn_tp_degr_max Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(se_dn_tp_degr_max, Single)
            End If
        End Function

        Public Function DegredationDownlinkGP() As Single?
            Dim se_dn_gp_degr_max As Object = Me.values("se_dn_gp_degr_max")
            If se_dn_gp_degr_max Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(se_dn_gp_degr_max, Single)
            End If
        End Function

        Public Function DegredationUplink() As Single?
            Dim se_up_degr_max As Object = Me.values("se_up_degr_max")
            If se_up_degr_max Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(se_up_degr_max, Single)
            End If
        End Function

        Public Function DegredationAggregate() As Single?
            Dim agg_degr_max As Object = Me.values("agg_degr_max")
            If agg_degr_max Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(agg_degr_max, Single)
            End If
        End Function

    End Class


#End Region

#Region "Emission"

    ''' <summary>
    ''' One row of emiss, identified by grp_id and seq_no; the shared methods also let callers parse
    ''' an emission code without a row.
    ''' </summary>
    <Serializable()> Public Class EmissionData
        Inherits Data

        ''' <summary>
        ''' EmissionType picks one of these values from the characters of the emission code, and
        ''' EmissionTypeConverter supplies their display text.
        ''' </summary>
        <TypeConverter(GetType(EmissionTypeConverter))>
        Public Enum typCarrier As Byte
            Other
            TVFM
            Analogue
            Digital
        End Enum

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[emiss].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' Shows the emission code, which is Nothing when design_emi was null in the row.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return EmissionCode()
        End Function

        Public Overrides Function Key() As String
            ' used to check for equality and for compare
            Return Join(New List(Of String) From {Me.values("grp_id").ToString, Me.values("seq_no").ToString}.ToArray(), "|")
        End Function

        ''' <summary>
        ''' CType returns grp_id as text, so an integer 42 becomes "42".
        ''' </summary>
        Public Function GroupLink() As String
            If Me.values("grp_id") Is Nothing Then
                Return Nothing
            Else
                Return CType(Me.values("grp_id"), String)
            End If
        End Function

        Public Function MaxPSD() As Single?
            Dim pwr_ds_max As Object = Me.values("pwr_ds_max")
            If pwr_ds_max Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(pwr_ds_max, Single)
            End If
        End Function

        Public Function MinPSD() As Single?
            Dim pwr_ds_min As Object = Me.values("pwr_ds_min")
            If pwr_ds_min Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(pwr_ds_min, Single)
            End If
        End Function

        Public Function MaxPower() As Single?
            Dim pep_max As Object = Me.values("pep_max")
            If pep_max Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(pep_max, Single)
            End If
        End Function

        Public Function MinPower() As Single?
            Dim pep_min As Object = Me.values("pep_min")
            If pep_min Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(pep_min, Single)
            End If
        End Function

        Public Function CN() As Single?
            Dim c_to_n As Object = Me.values("c_to_n")
            If c_to_n Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(c_to_n, Single)
            End If
        End Function

        Public Function PSDoverBW() As Single?
            Dim pwr_ds_nbw As Object = Me.values("pwr_ds_nbw")
            If pwr_ds_nbw Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(pwr_ds_nbw, Single)
            End If
        End Function

        ''' <summary>
        ''' The only accessor that checks ContainsKey first, so rows from a query without a
        ''' pwr_ds_nbc column give Nothing instead of throwing.
        ''' </summary>
        Public Function PSDoverNBW() As Single?
            If Me.values.ContainsKey("pwr_ds_nbc") Then
                Dim pwr_ds_nbc As Object = Me.values("pwr_ds_nbc")
                If pwr_ds_nbc Is Nothing Then
                    Return Nothing
                Else
                    Return DirectCast(pwr_ds_nbc, Single)
                End If
            Else
                Return Nothing
            End If
        End Function

        Public Function NecessaryBandwidth() As Single?
            ' Feeds this row's design_emi into the shared parser below.
            Return NecessaryBandwidth(EmissionCode)
        End Function

        Public Function EquivalentBandwidth() As Single?
            Return EquivalentBandwidth(MaxPower(), MaxPSD())
        End Function

        ''' <summary>
        ''' Both inputs must be present, otherwise Nothing; for example MaxPower 10 and MaxPSD -30
        ''' give 10 ^ (40 / 10) = 10000, divided by 1000 is 10. The ^ operator works in Double, and
        ''' the result is narrowed to Single on return.
        ''' </summary>
        Public Shared Function EquivalentBandwidth(MaxPower As Single?, MaxPSD As Single?) As Single?
            If MaxPower.HasValue AndAlso MaxPSD.HasValue Then
                Return 10 ^ ((MaxPower.Value - MaxPSD.Value) / 10) / 1000
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' The same formula for callers holding plain Single values, with no null handling.
        ''' </summary>
        Public Shared Function EquivalentBandwidth(MaxPower As Single, MaxPSD As Single) As Single
            Return 10 ^ ((MaxPower - MaxPSD) / 10) / 1000

        End Function

        ''' <summary>
        ''' Reads only the first four characters: a G, M, K or H becomes the culture's decimal
        ''' separator and sets the multiplier, and every other character is copied. For "36M0G7W"
        ''' the text "36M0" becomes "36.0" with multiplier 1000, giving 36000; for "2K70J3E" it
        ''' gives 2.7 × 1 = 2.7. With no such letter the multiplier stays Nothing and the result is
        ''' Nothing. If two such letters appear, the text gets two separators, parsing fails, and
        ''' the result is also Nothing.
        ''' </summary>
        Public Shared Function NecessaryBandwidth(EmissionCode As String) As Single?
            ' In Visual Basic a Nothing string compares equal to "", so a missing code also
            ' returns Nothing here.
            If EmissionCode = "" Then
                Return Nothing
            Else
                If EmissionCode.Length >= 4 Then
                    'Returns the Necessary Bandwidth of designated emission in Khz

                    Dim Bandwidth As Single? = Nothing
                    Dim Multiplier As Single? = Nothing

                    Dim Sbw As String = ""
                    For i = 0 To 3
                        Select Case EmissionCode.Substring(i, 1)
                            Case "G"
                                Multiplier = 1000000
                                ' The current culture's separator is used because Single.TryParse
                                ' without a culture argument parses with the current culture.
                                Sbw &= Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Case "M"
                                Multiplier = 1000
                                Sbw &= Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Case "K"
                                Multiplier = 1
                                Sbw &= Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Case "H"
                                Multiplier = 0.001
                                Sbw &= Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                            Case Else
                                Sbw &= EmissionCode.Substring(i, 1)
                        End Select
                    Next
                    Dim FloatSBW As Single
                    ' A parse failure leaves Bandwidth as Nothing instead of throwing.
                    If Multiplier.HasValue AndAlso Single.TryParse(Sbw, FloatSBW) Then
                        Bandwidth = FloatSBW * Multiplier
                    End If

                    Return Bandwidth
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Function SequenceNumber() As Integer?
            Dim seq_no As Object = Me.values("seq_no")
            If seq_no Is Nothing Then
                Return Nothing
            Else
                Return CType(seq_no, Integer)
            End If
        End Function

        Public Function EmissionCode() As String
            Dim design_emi As Object = Me.values("design_emi")
            If design_emi Is Nothing Then
                Return Nothing
            Else
                Return CType(design_emi, String)
            End If
        End Function

        Public Function EmissionType() As typCarrier
            Return EmissionType(EmissionCode)
        End Function

        ''' <summary>
        ''' Codes shorter than seven characters, or empty, give Other. Only the fifth character is
        ''' checked, plus the seventh when the fifth is "F". So "27M0F8F" gives TVFM, "27M0F8E"
        ''' gives Analogue, and "36M0G7W" gives Digital.
        ''' </summary>
        Public Shared Function EmissionType(EmissionCode As String) As typCarrier

            If EmissionCode = "" Then
                Return typCarrier.Other
            Else
                Dim DeliveredCode As String = EmissionCode
                If DeliveredCode.Length >= 7 Then
                    Dim ModulationTechniqueCriterion As String = DeliveredCode.Substring(4, 1)
                    Dim TypeOfModulatingSignalCriterion As String = DeliveredCode.Substring(6, 1)
                    Select Case ModulationTechniqueCriterion
                        Case "F"
                            Select Case TypeOfModulatingSignalCriterion
                                ' This empty case leaves the inner Select, so "F" or "W" reaches
                                ' the TVFM return below.
                                Case "F", "W"

                                Case Else
                                    Return typCarrier.Analogue
                            End Select
                            Return typCarrier.TVFM
                        Case "G"
                            Return typCarrier.Digital
                        Case Else
                            Return typCarrier.Other
                    End Select
                Else
                    Return typCarrier.Other
                End If
            End If
        End Function


        ''' <summary>
        ''' Converts between typCarrier values and display text, with TVFM shown as "FM/TV" rather
        ''' than its enum name.
        ''' </summary>
        Public Class EmissionTypeConverter
            Inherits EnumConverter

            Public Sub New()
                MyBase.New(GetType(EmissionData.typCarrier))
            End Sub

            Public Overrides Function ConvertTo(context As ComponentModel.ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is EmissionData.typCarrier Then
                    Select Case DirectCast(value, EmissionData.typCarrier)
                        Case EmissionData.typCarrier.Analogue
                            Return "Analogue"
                        Case EmissionData.typCarrier.Digital
                            Return "Digital"
                        Case EmissionData.typCarrier.Other
                            Return "Other"
                        Case EmissionData.typCarrier.TVFM
                            Return "FM/TV"
                    End Select
                End If
                ' Other destination types or non-typCarrier values are left to EnumConverter.
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            Public Overrides Function ConvertFrom(context As ComponentModel.ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
                If TypeOf value Is String Then
                    Dim strValue As String = DirectCast(value, String)
                    ' Matching is exact and case-sensitive; any other text, including "TVFM", is
                    ' passed to EnumConverter.
                    Select Case strValue
                        Case "Analogue"
                            Return EmissionData.typCarrier.Analogue
                        Case "Digital"
                            Return EmissionData.typCarrier.Digital
                        Case "Other"
                            Return EmissionData.typCarrier.Other
                        Case "FM/TV"
                            Return EmissionData.typCarrier.TVFM
                    End Select
                End If
                Return MyBase.ConvertFrom(context, culture, value)
            End Function

        End Class

    End Class

#End Region
End Class
