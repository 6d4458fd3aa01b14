' Loads and describes the parts of a filing notice. The private Populate routines on NoticeData
' each clear a child collection and fetch rows through ConstructDataTable or
' ConstructNoticeLevelDataTable, using a record class's OutputFields. Each row is wrapped in that
' class and attached to its group, its associated earth station or a notice-level list, and a flag
' is then set to mark the data as loaded. Three enum converters turn notice type, plan and
' notification reason values into display text and back. The record classes below wrap one row's
' values, build a Key from its columns and add typed accessors; GeoData also works out orbital
' separations between two satellites.
Imports ZendaDor.SQL.Search

Partial Public Class FilingData

    Partial Public Class NoticeData
        Inherits Data

        ''' <summary>
        ''' Rebuilds every group's AssociatedSpaceStations list from the database. Groups are
        ''' reached through EarthStationAntennas for an earth-station notice and through Beams
        ''' otherwise, so only the side that matches the notice is cleared. ODC is passed to
        ''' ConstructDataTable as given, Nothing included.
        ''' </summary>
        Private Overloads Sub PopulateAssociatedSpaceStationData(Optional ByVal ODC As System.Data.OleDb.OleDbConnection = Nothing)

            ' Clearing first means a second call replaces the lists instead of appending duplicate
            ' rows to them.
            If IsEarthStation() Then
                'reset
                For Each eas In EarthStationAntennas
                    For Each grp In eas.Groups
                        grp.AssociatedSpaceStations.Clear()
                    Next
                Next
            Else
                For Each beam In Beams
                    For Each grp In beam.Groups
                        grp.AssociatedSpaceStations.Clear()
                    Next
                Next
            End If

            Dim dt As DataTable = Me.ConstructDataTable(ODC, {AssociatedSpaceStationData.OutputFields})
            For Each row As DataRow In dt.Rows
                Dim associatedSpaceStation As New AssociatedSpaceStationData(row, dt.Columns)
                ' Each row is matched to its group by GroupLink; a row for which FindGroup returns
                ' Nothing is dropped without error.
                Dim group As GroupData = FindGroup(associatedSpaceStation.GroupLink)
                If group IsNot Nothing Then group.AssociatedSpaceStations.Add(associatedSpaceStation)
                ' Checked after each row, so a cancellation throws out of the loop partway. The
                ' groups then hold only the rows added so far, and the loaded flag below stays
                ' unset.
                ct.ThrowIfCancellationRequested()
            Next

            ' Set only after every row has been handled, so the flag means a full load finished.
            blnPopulatedAssociatedSpaceStationData = True

        End Sub

        ''' <summary>
        ''' Same clear-then-fill sequence as the associated space station load, applied to each
        ''' group's Emissions list. Rows with no matching group are skipped, and a cancellation
        ''' leaves blnPopulatedEmissionData unset.
        ''' </summary>
        Private Overloads Sub PopulateEmissionData(Optional ByVal ODC As System.Data.OleDb.OleDbConnection = Nothing)

            If IsEarthStation() Then
                'reset
                For Each eas In EarthStationAntennas
                    For Each grp In eas.Groups
                        grp.Emissions.Clear()
                    Next
                Next
            Else
                For Each beam In Beams
                    For Each grp In beam.Groups
                        grp.Emissions.Clear()
                    Next
                Next
            End If

            Dim dt As DataTable = Me.ConstructDataTable(ODC, {EmissionData.OutputFields})
            For Each row As DataRow In dt.Rows
                Dim emission As New EmissionData(row, dt.Columns)
                Dim group As GroupData = FindGroup(emission.GroupLink)
                If group IsNot Nothing Then group.Emissions.Add(emission)
                ct.ThrowIfCancellationRequested()
            Next

            blnPopulatedEmissionData = True

        End Sub
        ''' <summary>
        ''' Fills the notice-level AP30BAnnex4Results list rather than per-group lists, so no group
        ''' lookup is made and every returned row is kept. The table comes from
        ''' ConstructNoticeLevelDataTable instead of ConstructDataTable.
        ''' </summary>
        Private Overloads Sub PopulateAP30BAnnex4ResultsData(Optional ByVal ODC As System.Data.OleDb.OleDbConnection = Nothing)
            AP30BAnnex4Results.Clear()
            Dim dt As DataTable = Me.ConstructNoticeLevelDataTable(ODC, {AP30BAnnex4ResultData.OutputFields})
            For Each row As DataRow In dt.Rows
                AP30BAnnex4Results.Add(New AP30BAnnex4ResultData(row, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next
            blnPopulatedAP30BAnnex4ResultsData = True
        End Sub
        ''' <summary>
        ''' Rebuilds the AP30B_Ref_Se list of each associated earth station under every beam group.
        ''' Unlike the group-level loaders, this one walks only Beams and has no earth-station
        ''' branch.
        ''' </summary>
        Private Overloads Sub PopulateAP30BRefSEData(Optional ByVal ODC As System.Data.OleDb.OleDbConnection = Nothing)

            For Each bm As FilingData.BeamData In Me.Beams
                For Each grp As FilingData.GroupData In bm.Groups
                    For Each ses As FilingData.AssociatedEarthStationData In grp.AssociatedEarthStations
                        ses.AP30B_Ref_Se.Clear()
                    Next
                Next
            Next

            Dim dt As DataTable = Me.ConstructDataTable(ODC, {AP30BRefSEData.OutputFields})
            For Each row As DataRow In dt.Rows
                Dim aprse As New AP30BRefSEData(row, dt.Columns)
                ' Each row is matched by comparing every station's Key with the row's
                ' AssociatedEarthStationLink across all beams and groups, so the work grows with
                ' rows times stations.
                Dim linkedSes As AssociatedEarthStationData = Nothing
                For Each bm As FilingData.BeamData In Me.Beams
                    For Each grp As FilingData.GroupData In bm.Groups
                        For Each ses As FilingData.AssociatedEarthStationData In grp.AssociatedEarthStations
                            If ses.Key = aprse.AssociatedEarthStationLink Then
                                linkedSes = ses
                                ' Exit For leaves only the innermost loop. The outer loops keep
                                ' scanning later groups and beams, so if two stations share a Key,
                                ' the row goes to the last one found.
                                Exit For
                            End If
                        Next
                    Next
                Next
                ' Rows whose link matches no station are discarded.
                If linkedSes IsNot Nothing Then linkedSes.AP30B_Ref_Se.Add(aprse)
                ct.ThrowIfCancellationRequested()
            Next

            blnPopulatedAP30BRefSEData = True

        End Sub
        ''' <summary>
        ''' A notice-level list like AP30BAnnex4Results, but read through ConstructDataTable. Every
        ''' row is kept, and the flag is set only after the loop completes.
        ''' </summary>
        Private Overloads Sub PopulateAP30BRefAggData(Optional ByVal ODC As System.Data.OleDb.OleDbConnection = Nothing)
            AP30B_Ref_Agg.Clear()
            Dim dt As DataTable = Me.ConstructDataTable(ODC, {AP30BRefAggData.OutputFields})
            For Each row As DataRow In dt.Rows
                AP30B_Ref_Agg.Add(New AP30BRefAggData(row, dt.Columns))
                ct.ThrowIfCancellationRequested()
            Next
            blnPopulatedAP30BRefAggData = True
        End Sub

        ''' <summary>
        ''' The attribute makes TypeDescriptor-based conversion, such as in a property grid, use
        ''' NoticeTypeConverter, which gives long names to the first five members.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(NoticeTypeConverter))>
        Public Enum typNoticeType As Byte
            'DO NOT CHANGE THE BYTE VALUES AS THEY ARE LINKED TO THE OFFSET BITMAP IMAGES!
            Geo = 0
            NonGeo = 1
            RA = 2
            SpecificES = 3
            TypicalES = 4
            ' Types that the analyses test for but that NoticeType(ntc_type) does not return.
            Geo_MOD
            NonGeo_MOD
            NonGeo_RSL
            Gso_Planned
            Non_Gso_Area_served
            Non_Gso_Circle
            res873
            AP30
            ResA1
            ResA4
            ResS1
            ResS3
            ResS4
            FX01
            API
            SpaceService
            RES49
            SpaceStationList
        End Enum

        ''' <summary>
        ''' Only Geo through TypicalES get descriptive text. Any other member falls through to
        ''' EnumConverter, which yields the member name, for example Geo_MOD.
        ''' </summary>
        Public Class NoticeTypeConverter
            Inherits System.ComponentModel.EnumConverter

            Public Sub New()
                MyBase.New(GetType(typNoticeType))
            End Sub

            Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is typNoticeType Then
                    Select Case DirectCast(value, typNoticeType)
                        Case typNoticeType.Geo : Return "Geostationary"
                        Case typNoticeType.NonGeo : Return "Non-Geostationary"
                        Case typNoticeType.RA : Return "Radio Astronomy Station"
                        Case typNoticeType.SpecificES : Return "Specific Earth Station"
                        Case typNoticeType.TypicalES : Return "Typical Earth Station"
                    End Select
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            ''' <summary>
            ''' Reverse of ConvertTo for the five descriptive strings. Any other string, including a
            ''' member name such as API, goes to EnumConverter, which parses enum names and throws
            ''' for text it cannot match.
            ''' </summary>
            Public Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
                If TypeOf value Is String Then
                    Select Case DirectCast(value, String)
                        Case "Geostationary" : Return typNoticeType.Geo
                        Case "Non-Geostationary" : Return typNoticeType.NonGeo
                        Case "Radio Astronomy Station" : Return typNoticeType.RA
                        Case "Specific Earth Station" : Return typNoticeType.SpecificES
                        Case "Typical Earth Station" : Return typNoticeType.TypicalES
                    End Select
                End If
                Return MyBase.ConvertFrom(context, culture, value)
            End Function

        End Class

        ''' <summary>
        ''' Every typPlanID member has a display string, so the converter below round-trips each
        ''' value through its text.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(PlanIDConverter))>
        Public Enum typPlanID As Byte
            ''' <summary>
            ''' None is 0, the default value of a typPlanID field.
            ''' </summary>
            None
            AP30
            AP30A
            AP30_A_R2
            AP30B
        End Enum

        Public Class PlanIDConverter
            Inherits System.ComponentModel.EnumConverter

            Public Sub New()
                MyBase.New(GetType(typPlanID))
            End Sub

            Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is typPlanID Then
                    Select Case DirectCast(value, typPlanID)
                        Case typPlanID.None : Return "(none)"
                        Case typPlanID.AP30 : Return "Appendix 30"
                        Case typPlanID.AP30A : Return "Appendix 30A"
                        Case typPlanID.AP30_A_R2 : Return "Appendix 30/30A Region 2"
                        Case typPlanID.AP30B : Return "Appendix 30B"
                    End Select
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            Public Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
                If TypeOf value Is String Then
                    Select Case DirectCast(value, String)
                        Case "(none)" : Return typPlanID.None
                        Case "Appendix 30" : Return typPlanID.AP30
                        Case "Appendix 30A" : Return typPlanID.AP30A
                        Case "Appendix 30/30A Region 2" : Return typPlanID.AP30_A_R2
                        Case "Appendix 30B" : Return typPlanID.AP30B
                    End Select
                End If
                Return MyBase.ConvertFrom(context, culture, value)
            End Function

        End Class

        <System.ComponentModel.TypeConverter(GetType(NotificationReasonConverter))>
        Public Enum typNotificationReason As Byte
            A
            B
            C
            D
            N
            P
            U
            X
            ' Reasons the analyses name that NotificationReason(ntf_rsn) does not return.
            Null
            S
        End Enum

        ''' <summary>
        ''' Each of the eight letter codes A, B, C, D, N, P, U and X maps to exactly one text and
        ''' back, so those eight round-trip through display strings.
        ''' </summary>
        Public Class NotificationReasonConverter
            Inherits System.ComponentModel.EnumConverter

            Public Sub New()
                MyBase.New(GetType(typNotificationReason))
            End Sub

            Public Overrides Function ConvertTo(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is typNotificationReason Then
                    Select Case DirectCast(value, typNotificationReason)
                        Case typNotificationReason.A : Return "Advanced Publication"
                        Case typNotificationReason.B : Return "AP30/30A"
                        Case typNotificationReason.C : Return "Coordination Request"
                        Case typNotificationReason.D : Return "ES Coordination"
                        Case typNotificationReason.N : Return "Notification"
                        Case typNotificationReason.P : Return "AP30B"
                        Case typNotificationReason.U : Return "RES49"
                        Case typNotificationReason.X : Return "RES35"
                    End Select
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            Public Overrides Function ConvertFrom(context As System.ComponentModel.ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object) As Object
                If TypeOf value Is String Then
                    Select Case DirectCast(value, String)
                        Case "Advanced Publication" : Return typNotificationReason.A
                        Case "AP30/30A" : Return typNotificationReason.B
                        Case "Coordination Request" : Return typNotificationReason.C
                        Case "ES Coordination" : Return typNotificationReason.D
                        Case "Notification" : Return typNotificationReason.N
                        Case "AP30B" : Return typNotificationReason.P
                        Case "RES49" : Return typNotificationReason.U
                        Case "RES35" : Return typNotificationReason.X
                    End Select
                End If
                Return MyBase.ConvertFrom(context, culture, value)
            End Function

        End Class

    End Class

    ''' <summary>
    ''' Wraps a row of the notice table and adds the plan code and the provision description.
    ''' </summary>
    <Serializable()> Public Class NoticeExtraData
        Inherits Data

        Enum typPlanCode As Byte
            None
            R13Plan
            R13List
            R2Plan
            R2Mod
        End Enum

        Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Selects every column of the notice table; Key reads the unqualified ntc_id from it.
        ''' </summary>
        Public Overloads Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[notice].*", typExpression.typString)
        End Function

        Overrides Function Key() As String
            Return values("ntc_id")
        End Function

        ''' <summary>
        ''' Translates f_aa_type: A gives R13Plan, B R13List, M R2Mod and P R2Plan. A missing value
        ''' and any other code, such as X, both give None, so callers cannot tell an absent code
        ''' from an unrecognised one.
        ''' </summary>
        Function PlanCode() As typPlanCode
            Dim obj As Object = values("f_aa_type")
            If obj Is Nothing Then
                Return typPlanCode.None
            Else
                Select Case obj.ToString
                    Case "A" : Return typPlanCode.R13Plan
                    Case "B" : Return typPlanCode.R13List
                    Case "M" : Return typPlanCode.R2Mod
                    Case "P" : Return typPlanCode.R2Plan
                    Case Else : Return typPlanCode.None
                End Select
            End If
        End Function

        ''' <summary>
        ''' Returns the prov_desc value as a String, or Nothing when it is absent; the Object is
        ''' converted implicitly on return.
        ''' </summary>
        Function ProvisionDescription() As String
            Dim obj As Object = values("prov_desc")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return obj
            End If
        End Function

    End Class

    ''' <summary>
    ''' Wraps a row of the geo table and adds orbital position data. The separation helpers are
    ''' Shared, so they also work on bare longitudes without a row.
    ''' </summary>
    <Serializable()> Public Class GeoData
        Inherits Data

        Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Overloads Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[geo].*", typExpression.typString)
        End Function

        ''' <summary>
        ''' Reads the table-qualified geo.ntc_id, unlike NoticeExtraData, which reads the plain
        ''' ntc_id.
        ''' </summary>
        Overrides Function Key() As String
            Return values("geo.ntc_id")
        End Function

        ''' <summary>
        ''' Nominal longitude in degrees as a nullable Single. A missing value gives Nothing rather
        ''' than 0, so the separation routines can in turn return Nothing.
        ''' </summary>
        Function OrbitalPosition() As Nullable(Of Single)
            Dim obj As Object = values("long_nom")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return CSng(obj)
            End If
        End Function

        ''' <summary>
        ''' The east and west tolerances follow the same pattern. CalculateGeoCentricAngle treats a
        ''' missing tolerance as 0.
        ''' </summary>
        Function LongitudinalToleranceEast() As Nullable(Of Single)
            Dim obj As Object = values("tol_east")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return CSng(obj)
            End If
        End Function

        Function LongitudinalToleranceWest() As Nullable(Of Single)
            Dim obj As Object = values("tol_west")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return CSng(obj)
            End If
        End Function

        ''' <summary>
        ''' Nullable wrapper over the Single overload: both positions are needed, otherwise the
        ''' result is Nothing.
        ''' </summary>
        Shared Function OrbitalSeparation(ByVal orbPosA As Nullable(Of Single), ByVal orbPosB As Nullable(Of Single)) As Nullable(Of Single)
            If orbPosA.HasValue AndAlso orbPosB.HasValue Then
                Return OrbitalSeparation(orbPosA.Value, orbPosB.Value)
            Else
                Return Nothing
            End If
        End Function

        Function CalculateOrbitalSeparation(ByVal other As GeoData) As Nullable(Of Single)
            Return OrbitalSeparation(Me.OrbitalPosition, other.OrbitalPosition)
        End Function

        ''' <summary>
        ''' Smallest separation between two satellites when each may drift within its tolerance
        ''' window. Each window runs from the position minus the west tolerance to the position plus
        ''' the east tolerance, and the four pairings of window edges are compared. Example: A at 10
        ''' with tolerances 1 and 1 spans 9 to 11, and B at 15 with 2 and 2 spans 13 to 17. The edge
        ''' separations are 4, 8, 2 and 6, so the result is 2.
        ''' </summary>
        Shared Function CalculateGeoCentricAngle(ByVal orbPosA As Nullable(Of Single), ByVal tolEastA As Nullable(Of Single), ByVal tolWestA As Nullable(Of Single), ByVal orbPosB As Nullable(Of Single), ByVal tolEastB As Nullable(Of Single), ByVal tolWestB As Nullable(Of Single)) As Nullable(Of Single)

            If orbPosA.HasValue AndAlso orbPosB.HasValue Then

                ' A missing tolerance is taken as 0, so a satellite without tolerances is treated
                ' as a point at its nominal position. Only a missing position gives Nothing.
                If Not tolWestA.HasValue Then tolWestA = 0
                If Not tolEastA.HasValue Then tolEastA = 0

                If Not tolWestB.HasValue Then tolWestB = 0
                If Not tolEastB.HasValue Then tolEastB = 0

                Dim minWestA As Single = orbPosA.Value - tolWestA.Value
                Dim maxEastA As Single = orbPosA.Value + tolEastA.Value

                Dim minWestB As Single = orbPosB.Value - tolWestB.Value
                Dim maxEastB As Single = orbPosB.Value + tolEastB.Value

                ' Each pairing goes through OrbitalSeparation, so edges on either side of 0/360
                ' are measured the short way round. The Double minimum is narrowed back to Single
                ' on return.
                Dim minGcA As Double = Math.Min(OrbitalSeparation(minWestA, minWestB), OrbitalSeparation(minWestA, maxEastB))
                minGcA = Math.Min(minGcA, OrbitalSeparation(maxEastA, minWestB))
                minGcA = Math.Min(minGcA, OrbitalSeparation(maxEastA, maxEastB))

                Return minGcA

            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Instance form that passes both satellites' positions and tolerances to the Shared
        ''' version.
        ''' </summary>
        Function CalculateGeoCentricAngle(ByVal other As GeoData) As Nullable(Of Single)
            Return CalculateGeoCentricAngle(Me.OrbitalPosition, Me.LongitudinalToleranceEast, Me.LongitudinalToleranceWest, other.OrbitalPosition, other.LongitudinalToleranceEast, other.LongitudinalToleranceWest)
        End Function

        ''' <summary>
        ''' Angular distance along the orbit: the absolute difference, replaced by 360 minus that
        ''' difference when it is above 180, then rounded to 4 decimals. Example: 350 and 10 differ
        ''' by 340, which gives 20. A difference of exactly 180 stays 180.
        ''' </summary>
        Shared Function OrbitalSeparation(ByVal posA As Single, ByVal posB As Single) As Single
            Dim minAngle As Single = Math.Abs(posA - posB)
            If minAngle > 180 Then
                Return Math.Round(360 - minAngle, 4)
            Else
                Return Math.Round(minAngle, 4)
            End If
        End Function

    End Class

    ''' <summary>
    ''' Row wrapper for the non_geo table, exposing only a key read from the qualified
    ''' non_geo.ntc_id.
    ''' </summary>
    <Serializable()> Public Class NonGeoData
        Inherits Data

        Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Overloads Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[non_geo].*", typExpression.typString)
        End Function

        Overrides Function Key() As String
            Return values("non_geo.ntc_id")
        End Function

    End Class

    ''' <summary>
    ''' Row wrapper for the e_stn table. Country returns ctry as a String, or Nothing when it is
    ''' absent.
    ''' </summary>
    <Serializable()> Public Class EarthStationData
        Inherits Data

        Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Overloads Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[e_stn].*", typExpression.typString)
        End Function

        Overrides Function Key() As String
            Return values("e_stn.ntc_id")
        End Function

        Public Function Country() As String
            Dim obj As Object = values("ctry")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return obj
            End If
        End Function

    End Class

    <Serializable()> Partial Public Class TransactionCoordinationInformationData
        Inherits Data

        Sub New(row As DataRow, columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Overloads Shared Function OutputFields() As SQLExpression
            Return New SQLExpression("ALL", "[tr_provn].*", typExpression.typString)
        End Function

        ''' <summary>
        ''' Composite key from five columns joined with a vertical bar. For example, ntc_id,
        ''' coord_prov, agree_st, wic_no and seq_no values of 1, 2, 3, 4 and 5 give 1|2|3|4|5. Rows
        ''' that share a notice but differ in any of the other four columns get distinct keys.
        ''' </summary>
        Overrides Function Key() As String
            Dim keysar As New List(Of String)
            keysar.Add(values("ntc_id").ToString)
            keysar.Add(values("coord_prov").ToString)
            keysar.Add(values("agree_st").ToString)
            keysar.Add(values("wic_no").ToString)
            keysar.Add(values("seq_no").ToString)
            Return Join(keysar.ToArray, "|")
        End Function

        Function Admin() As String
            Dim obj As Object = values("adm")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return obj
            End If
        End Function

        ''' <summary>
        ''' Unlike the other accessors, this one trims surrounding spaces, so a padded ntwk_org
        ''' value compares equal to its unpadded form.
        ''' </summary>
        Function NetworkOrganisation() As String
            Dim obj As Object = values("ntwk_org")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return CStr(obj).Trim
            End If
        End Function

        Function Country() As String
            Dim obj As Object = values("ctry")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return obj
            End If
        End Function

        ''' <summary>
        ''' Returns coord_prov, the same column that forms the second part of Key.
        ''' </summary>
        Function Provision() As String
            Dim obj As Object = values("coord_prov")
            If obj Is Nothing Then
                Return Nothing
            Else
                Return obj
            End If
        End Function

    End Class

End Class
