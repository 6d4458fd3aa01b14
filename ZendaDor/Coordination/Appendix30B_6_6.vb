' Matches the groups of a geostationary notice against a list of requested countries and reports
' each match through events. Run walks every beam and group, optionally filtered by
' CommonRoutines.ConformsWithRR, and hands each group to Run6_6. Run6_6 resolves the group's
' service area through Retrieve_SACountry and raises PerformedCalculation once for each requested
' country inside that area. Missing or invalid service-area data is reported through ErrorOccurred
' and WarningOccurred rather than thrown, so handlers should be attached before calling Run. The
' DataCache is not serialized and is recreated on demand after deserialization.
Imports ZendaDor.ServiceArea_SpaceStation

Namespace Coordination
	<Serializable()> _
	Public Class Appendix30B_6_6
		<NonSerialized()> _
		Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
		<NonSerialized()> _
		Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
		<NonSerialized()> _
		Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
		<Serializable()> _
		Public Class ResultEventArgs
			Inherits EventArgs

			Public Property Result As ResultData

			Public Sub New(_result As ResultData)
				Result = _result
			End Sub
		End Class
		<NonSerialized()> _
		Public Event PerformedCalculation As EventHandler(Of ResultEventArgs)

		<Serializable()> _
		Public Class ResultData
			Public vCountry As String
			Public iGroup As Data.cGroupData

			Public Sub New()
			End Sub

			Public Sub New(_vCountry As String, _iGroup As Data.cGroupData)
				vCountry = _vCountry
				iGroup = _iGroup
			End Sub

			''' <summary>
			''' Clones the group, its parent beam and that beam's parent notice, then relinks them,
			''' so the copy's group points to the cloned beam and the cloned beam to the cloned
			''' notice. The group must have a parent beam that itself has a parent, or the Parent
			''' dereferences fail.
			''' </summary>
			Public Function Clone() As ResultData
				Dim _ResultData As New ResultData

				_ResultData.vCountry = vCountry
				_ResultData.iGroup = iGroup.Clone
				Dim iBeam As Data.cBeamData = iGroup.Parent.Clone
				Dim iNotice As Data.cNoticeData = iGroup.Parent.Parent.Clone
				_ResultData.iGroup.Parent = iBeam
				iBeam.Parent = iNotice

				Return _ResultData
			End Function
		End Class


		''' <summary>
		''' When True, only groups for which CommonRoutines.ConformsWithRR returns True are
		''' processed; when False, every group is processed.
		''' </summary>
		Public Property UseInterfererConformityWithRR As Boolean = True

		<NonSerialized()> _
		Private Data As DataCache = New DataCache

		<Serializable()> _
		Public Class DataCache
			<Serializable()> _
			Public Class SACountryList
				Inherits List(Of SACountry)

				''' <summary>
				''' Matches by reference with Is, so a distinct but equal service-area object is not
				''' found.
				''' </summary>
				Public Function Find(SA As interfaceSpaceStationSA) As SACountry
					For Each _SACountry In Me
						If _SACountry.SA Is SA Then Return _SACountry
					Next
					Return Nothing
				End Function
			End Class

			<Serializable()> _
			Public Class SACountry
				Public SA As interfaceSpaceStationSA
				Public lstCountries As List(Of String)

				Public Sub New(_SA As interfaceSpaceStationSA)
					SA = _SA
					' The country list is captured from the service area when the entry is built.
					lstCountries = SA.CountriesInside
				End Sub
			End Class

			Public lstSACountry As New SACountryList

			Public Sub New()
			End Sub

			Public Sub Clear()
				lstSACountry.Clear()
			End Sub
		End Class

		Public Function Run(vCountries As List(Of String), iNotice As Data.cNoticeData, objProgress As IProgress(Of ProgressEventArgs), ct As Threading.CancellationToken) As Boolean
			Dim intTotal As Integer = iNotice.Beams.Count
			Dim intCounter As Integer = 0
			' Non-geostationary notices are skipped but still return True; intTotal is computed
			' before this check, so Beams is read either way.
			If iNotice.NoticeType <> FilingData.NoticeData.typNoticeType.Geo Then Return True
			If objProgress IsNot Nothing Then objProgress.Report(New ProgressEventArgs(0, "Calculating: " & iNotice.ToString))
			For Each iBeam In iNotice.Beams
				' The percentage counts only the beams finished before this one, so with 4 beams
				' the reports are 0, 25, 50 and 75. A notice with no beams never enters the loop,
				' so a zero intTotal is never divided by.
				If objProgress IsNot Nothing Then objProgress.Report(New ProgressEventArgs(CInt(100 * intCounter / intTotal), ""))
				For Each iGroup In iBeam.Groups
					If Not UseInterfererConformityWithRR OrElse CommonRoutines.ConformsWithRR(iGroup) Then
						Run6_6(vCountries, iGroup)
					End If
					' Cancellation is checked after every group and again after every beam, and it
					' throws OperationCanceledException out of Run.
					ct.ThrowIfCancellationRequested()
				Next
				ct.ThrowIfCancellationRequested()
				intCounter += 1
			Next
			Return True
		End Function

		Public Sub ClearCache()
			Data.Clear()
		End Sub

		Protected Overridable Sub OnErrorOccurred(e As InterfaceDataEventArgs)
			RaiseEvent ErrorOccurred(Me, e)
		End Sub

		Protected Overridable Sub OnWarningOccurred(e As InterfaceDataEventArgs)
			RaiseEvent WarningOccurred(Me, e)
		End Sub

		Protected Overridable Sub OnMessageOccurred(e As InterfaceDataEventArgs)
			RaiseEvent MessageOccurred(Me, e)
		End Sub

		Protected Overridable Sub OnPerformedCalculation(e As ResultEventArgs)
			RaiseEvent PerformedCalculation(Me, e)
		End Sub

		Private Sub Run6_6(vCountries As List(Of String), iGroup As Data.cGroupData)
			' A missing SA number, missing diagrams or an unknown SA number all raise the same
			' error. Retrieve_SACountry repeats the lookup with its own checks.
			If iGroup.SANumber IsNot Nothing AndAlso
			iGroup.Parent.Diagrams IsNot Nothing AndAlso
			iGroup.Parent.Diagrams.FindSA(iGroup.SANumber.Value, True) IsNot Nothing Then
				Dim _SACountry As DataCache.SACountry = Retrieve_SACountry(iGroup.Parent, iGroup)
				If _SACountry IsNot Nothing AndAlso _SACountry.lstCountries IsNot Nothing AndAlso _SACountry.lstCountries.Count > 0 Then
					' Iterates the caller's list, so a country listed twice raises the event
					' twice; Contains uses ordinal, case-sensitive string equality.
					For Each _Country In vCountries
						If _SACountry.lstCountries.Contains(_Country) Then
							' The result refers to the live group object; ResultData.Clone gives a
							' detached copy.
							OnPerformedCalculation(New ResultEventArgs(New ResultData(_Country, iGroup)))
						End If
					Next
				End If
			Else
				OnErrorOccurred(New InterfaceDataEventArgs(iGroup, "No Service Area found associated with this group."))
			End If
		End Sub

		Private Function Retrieve_SACountry(saBeam As Data.cBeamData, saGroup As Data.cGroupData) As DataCache.SACountry
			' Data is NonSerialized, so it is Nothing after deserialization and is recreated here.
			If Data Is Nothing Then Data = New DataCache
			Dim mSA As interfaceSpaceStationSA = Nothing
			Dim oSA As DataCache.SACountry = Nothing

			' At least one saCO entry must exist before any lookup; otherwise the error is raised
			' against the beam.
			If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
				OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
				Return Nothing
			End If
			If saGroup.SANumber IsNot Nothing Then
				mSA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
				If mSA Is Nothing Then
					OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & CStr(saGroup.SANumber.Value) & "."))
					Return Nothing
				End If
				' Test returns a non-empty message when the service area is invalid; the message
				' is reported and the lookup stops.
				Dim strError As String = mSA.Test
				If strError <> "" Then
					OnErrorOccurred(New InterfaceDataEventArgs(saBeam, strError))
					Return Nothing
				End If
			Else
				OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
				Return Nothing
			End If

			' Looks up an existing entry by service-area identity; if none is found, a fresh entry
			' is built from the area's countries.
			oSA = Data.lstSACountry.Find(mSA)
			If oSA Is Nothing Then oSA = New DataCache.SACountry(mSA)
			Return oSA
		End Function
	End Class
End Namespace
