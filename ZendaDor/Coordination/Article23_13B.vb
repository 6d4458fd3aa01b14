' Checks which requested countries lie inside the service area of each qualifying group of an API
' notice, and raises one PerformedCalculation event for each matching country and group. Run walks
' the beams and groups and filters them by notice type, optional RR conformity and the
' Art21Criteria service class, then hands each group to Run2313B. Run2313B resolves the group's
' service area through Retrieve_SACountry, which validates the beam's diagrams and returns an
' SACountry holding the area's country list. That SACountry is looked up first in the DataCache by
' object identity. Problems are reported through the ErrorOccurred and WarningOccurred events.
Imports ZendaDor.FilingData.ServiceClassData.typClass

Namespace Coordination
    <Serializable()> Public Class Article23_13B
#Region "Events"
        ''' <summary>
        ''' The events are marked NonSerialized, so subscribed handlers are not carried along when
        ''' the object is serialized.
        ''' </summary>
        <NonSerialized()> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized()> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized()> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized()> Public Event PerformedCalculation As EventHandler(Of ResultEventArgs)
#End Region

#Region "Declarations"
        ''' <summary>
        ''' Defaults to True, so unless a caller switches it off, Run skips groups that
        ''' CommonRoutines.ConformsWithRR rejects.
        ''' </summary>
        Private _UseInterfererConformityWithRR As Boolean = True
        ''' <summary>
        ''' Not serialized, so after deserialization this field can be Nothing; Retrieve_SACountry
        ''' recreates it before use.
        ''' </summary>
        <NonSerialized()> Dim Data As New DataCache
#End Region

#Region "Properties"
        ''' <summary>
        ''' Flag to enable a filter to consider only interferers (conform with RR) in the results.
        ''' </summary>
        Public Property UseInterfererConformityWithRR() As Boolean
            Get
                Return _UseInterfererConformityWithRR
            End Get
            Set(ByVal value As Boolean)
                _UseInterfererConformityWithRR = value
            End Set
        End Property
#End Region

#Region "Public methods"
        ''' <summary>
        ''' Runs analisys of application of Article 23.13B for every group of the given notice.
        ''' </summary>
        ''' <param name="vCountries">List of countries to be checked.</param>
        ''' <param name="iNotice">Notice to be analysed.</param>
        ''' <param name="objProgress">Implementation of a IProgress interface to keep updated about the GUI.</param>
        ''' <param name="ct">Cancellation token to cancel process.</param>
        ''' <returns>True when the calculation completes.</returns>
        Public Function Run(vCountries As List(Of String), iNotice As Data.cNoticeData, objProgress As IProgress(Of ProgressEventArgs), ct As System.Threading.CancellationToken) As Boolean

            ' total is read before the notice-type check; with zero beams the loop never runs, so
            ' the progress division is never reached.
            Dim total As Integer = iNotice.Beams.Count
            Dim current As Integer = 0
            ' Notices other than API are not analysed, yet the method still returns True.
            If iNotice.NoticeType <> FilingData.NoticeData.typNoticeType.API Then Return True

            If objProgress IsNot Nothing Then objProgress.Report(New ProgressEventArgs(0, "Calculating: " + iNotice.ToString))

            For Each iBeam As Data.cBeamData In iNotice.Beams

                ' Reported at the start of each beam as the share of beams already finished; "/"
                ' yields a Double, so with 3 beams the second report is CInt(100*1/3) = 33 rather
                ' than an integer-truncated value.
                If objProgress IsNot Nothing Then objProgress.Report(New ProgressEventArgs(CInt((100 * current / total)), ""))
                For Each iGroup As Data.cGroupData In iBeam.Groups
                    ' OrElse short-circuits, so ConformsWithRR is evaluated only when the filter
                    ' is on.
                    If (Not Me.UseInterfererConformityWithRR) OrElse (CommonRoutines.ConformsWithRR(iGroup)) Then
                        If iGroup.ServiceClasses IsNot Nothing Then
                            If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.Art21Criteria) Then

                                ' Only groups carrying the Art21Criteria service class reach the
                                ' analysis; groups with no service classes are skipped without any
                                ' message.
                                Run2313B(vCountries, iGroup)
                            End If
                        End If
                    End If
                    ' ThrowIfCancellationRequested throws OperationCanceledException, so a
                    ' cancelled run ends by exception and never returns False.
                    ct.ThrowIfCancellationRequested() 'Check if calculation is requested to be cancelled
                Next
                ct.ThrowIfCancellationRequested() 'Check if calculation is requested to be cancelled
                ' current advances only after all of the beam's groups are done, so each report
                ' reflects the beams completed before it.
                current += 1
            Next
            Return True
        End Function

        ''' <summary>
        ''' Empties the list of SACountry entries that Retrieve_SACountry searches.
        ''' </summary>
        Public Sub ClearCache()
            Data.Clear()
        End Sub
#End Region

#Region "Private methods"
        Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
            RaiseEvent ErrorOccurred(Me, e)
        End Sub

        Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)

            RaiseEvent WarningOccurred(Me, e)
        End Sub

        Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)

            RaiseEvent MessageOccurred(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedCalculation(ByVal e As ResultEventArgs)
            RaiseEvent PerformedCalculation(Me, e)
        End Sub

        ''' <summary>
        ''' Run the 23.13.B calculation for the given group.
        ''' </summary>
        ''' <param name="vCountries">List of countries to be checked.</param>
        ''' <param name="iGroup">Group of the notice to be analysed.</param>
        Private Sub Run2313B(ByVal vCountries As List(Of String), iGroup As Data.cGroupData)

            ' Pre-check against the parent beam's diagrams; when the SA number is missing or no
            ' service area matches it, the group gets one error and produces no results.
            If iGroup.SANumber IsNot Nothing AndAlso iGroup.Parent.Diagrams IsNot Nothing AndAlso
                iGroup.Parent.Diagrams.FindSA(iGroup.SANumber, True) IsNot Nothing Then 'Minor filter to check if SA exists

                Dim SACountry As DataCache.SACountry = Retrieve_SACountry(iGroup.Parent, iGroup)
                ' An SA with a missing or empty country list yields no results and no message.
                If SACountry IsNot Nothing AndAlso SACountry.lstCountries IsNot Nothing AndAlso SACountry.lstCountries.Count > 0 Then
                    ' Iterates the caller's list, so a country listed twice raises two events;
                    ' matching uses List.Contains, which is ordinary case-sensitive string
                    ' equality.
                    For Each cCountry In vCountries

                        If SACountry.lstCountries.Contains(cCountry) Then

                            OnPerformedCalculation(New ResultEventArgs(New ResultData(cCountry, iGroup)))

                        End If
                    Next
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(iGroup, "No Service Area found associated with this group."))
            End If

        End Sub

        ''' <summary>
        ''' Returns Nothing after raising one message for the first failure, checked in this order:
        ''' no saCO diagram data, no SA number (warning), no SA found for that number, then a
        ''' non-empty message from the SA's Test.
        ''' </summary>
        Private Function Retrieve_SACountry(ByVal saBeam As Data.cBeamData, ByVal saGroup As Data.cGroupData) As DataCache.SACountry
            If Data Is Nothing Then Data = New DataCache
            Dim spaceStationSA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
                Return Nothing
            End If
            If saGroup.SANumber Is Nothing Then
                OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
                Return Nothing
            End If
            spaceStationSA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
            If spaceStationSA Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & CStr(saGroup.SANumber.Value) & "."))
                Return Nothing
            End If

            Dim tmpError As String = spaceStationSA.Test
            If tmpError <> "" Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, tmpError))
                Return Nothing
            Else

                ' The lookup compares SA objects by reference, so a separate but equal SA instance
                ' gets a fresh SACountry.
                Retrieve_SACountry = Data.lstSACountry.Find(spaceStationSA)
                If Retrieve_SACountry Is Nothing Then

                    ' A new entry takes its country list from the SA when it is constructed.
                    Retrieve_SACountry = New DataCache.SACountry(spaceStationSA)

                End If
            End If
        End Function
#End Region

#Region "NestedClasses"
        ''' <summary>
        ''' Carries one ResultData for each PerformedCalculation event.
        ''' </summary>
        <Serializable()> Public Class ResultEventArgs
            Inherits EventArgs
            Private _Data As ResultData

            Public Property Data() As ResultData
                Get
                    Return _Data
                End Get
                Set(ByVal value As ResultData)
                    _Data = value
                End Set
            End Property

            Public Sub New(ByVal _data As ResultData)
                Me.Data = _data
            End Sub
        End Class

        ''' <summary>
        ''' One match: a requested country found inside the group's service area.
        ''' </summary>
        <Serializable()> Public Class ResultData
            Public vCountry As String
            Public iGroup As Data.cGroupData

            Public Sub New()

            End Sub

            Public Sub New(ByVal _vCountry As String, ByVal _iGroup As Data.cGroupData)
                vCountry = _vCountry
                iGroup = _iGroup

            End Sub

            ''' <summary>
            ''' Clones the group, its parent beam and that beam's parent notice, then links the
            ''' cloned group to the cloned beam and the cloned beam to the cloned notice, so the
            ''' copy's Parent chain points to copies. The group, its beam and its notice must all be
            ''' set, or Clone fails.
            ''' </summary>
            Public Function Clone() As ResultData
                Clone = New ResultData()
                Clone.vCountry = vCountry
                Clone.iGroup = Me.iGroup.Clone
                Dim clonedBeam As Data.cBeamData = Me.iGroup.Parent.Clone
                Dim clonedNotice As Data.cNoticeData = Me.iGroup.Parent.Parent.Clone

                Clone.iGroup.Parent = clonedBeam
                clonedBeam.Parent = clonedNotice
            End Function
        End Class

        <Serializable()> Public Class DataCache
            Public lstSACountry As New SACountryList

            Public Sub New()

            End Sub

            Public Sub Clear()
                lstSACountry.Clear()
            End Sub

            <Serializable()> Public Class SACountryList
                Inherits List(Of SACountry)

                Public Sub New()

                End Sub

                ''' <summary>
                ''' Shadows List.Find with a linear search by reference identity and returns the
                ''' first entry whose SA is the same object, or Nothing.
                ''' </summary>
                Public Overloads Function Find(ByVal SA As ServiceArea_SpaceStation.interfaceSpaceStationSA) As SACountry
                    For Each stData In Me
                        If stData.SA Is SA Then Return stData
                    Next
                    Return Nothing
                End Function
            End Class

            <Serializable()> Public Class SACountry

                Public SA As ServiceArea_SpaceStation.interfaceSpaceStationSA
                Public lstCountries As List(Of String)
                Public Sub New(ByVal _SA As ServiceArea_SpaceStation.interfaceSpaceStationSA)
                    SA = _SA
                    ' The country list comes from SA.CountriesInside when the entry is created,
                    ' and Run2313B checks the requested countries against it.
                    lstCountries = SA.CountriesInside
                End Sub
            End Class
        End Class
#End Region


    End Class
End Namespace
