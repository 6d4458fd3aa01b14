' Compares each beam of one notice (vNotice) with each beam of another (iNotice) and raises No9_3
' or No9_5B for every group pair whose frequencies intersect and whose iNotice group carries the
' matching provision. Set the Include and Ignore flags before calling Run, which walks beam pairs
' and then group pairs, reports progress and honours the cancellation token. Each hit is handed to
' subscribers as a ResultEventArgs holding both sides and the shared frequencies.
Namespace Coordination
<Serializable>
Public Class API_ResolutionOfDifficulties
    <NonSerialized>
    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized>
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized>
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
	<NonSerialized>
	Public Event No9_3 As EventHandler(Of API_ResolutionOfDifficulties.ResultEventArgs)
	<NonSerialized>
	Public Event No9_5B As EventHandler(Of API_ResolutionOfDifficulties.ResultEventArgs)

	Public Property Include9_3 As Boolean = True
	Public Property Include9_5B As Boolean = True
	Public Property IgnoreIncumbent44NewNot As Boolean = False
	Public Property IgnoreNew44IncumbentNot As Boolean = False

    Public Function Run(ByVal vNotice As FilingData.NoticeData, ByVal iNotice As FilingData.NoticeData, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As Boolean
        Dim CalcID As Integer = 0
        ' NbCalc counts beam pairs. With 2 vBeams and 3 iBeams it is 6, so after 3 pairs progress
        ' is 50. If either list is empty the loops never run, so there is no division by zero.
        Dim NbCalc As Integer = vNotice.Beams.Count * iNotice.Beams.Count

		' calculations
		For Each vBeam In vNotice.Beams
			For Each iBeam In iNotice.Beams
				' Progress is reported before each pair is processed. For 6 pairs the last report
				' is CInt(500/6) = 83, and 100 is never reported.
				If Not objProgress Is Nothing Then objProgress.Report(New ProgressEventArgs(CInt(100 * CalcID / NbCalc), ""))
				' A beam-level overlap test avoids comparing groups of beams that cannot share
				' frequencies.
				If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
					For Each vGroup In vBeam.Groups
						For Each iGroup In iBeam.Groups
							' Provisions are read only from the iNotice group, and one group may
							' carry both.
							Dim With9_3 As Boolean = iGroup.Provision.Contains("9.1/IA")
							Dim With9_5B As Boolean = iGroup.Provision.Contains("9.1/IB")
							If (With9_3 AndAlso Me.Include9_3) OrElse (With9_5B AndAlso Me.Include9_5B) Then
								Dim DoNot As Boolean = False
								' The 4.4 filters are checked only when 9.1/IA is present. If they
								' set DoNot, the pair is skipped entirely, so a group holding both
								' provisions loses its No9_5B event as well.
								If With9_3 Then
									If Me.IgnoreIncumbent44NewNot Then
										If vGroup.Is4_4 AndAlso Not iGroup.Is4_4 Then DoNot = True
									End If
									If Me.IgnoreNew44IncumbentNot Then
										If Not vGroup.Is4_4 AndAlso iGroup.Is4_4 Then DoNot = True
									End If
								End If
								If Not DoNot Then
									Dim freq As Frequencies = vGroup.ToFrequencies(True).Intersect(iGroup.ToFrequencies(True))
									If freq.Data.Count > 0 Then
										' Both events can fire for the same pair. Receive-only
										' uplink groups suppress both.
										If With9_3 AndAlso Me.Include9_3 AndAlso Not Me.ReceiveOnlyCase(iBeam, iGroup) Then OnNo9_3(New ResultEventArgs(vNotice, vBeam, vGroup, iNotice, iBeam, iGroup, freq))
										If With9_5B AndAlso Me.Include9_5B AndAlso Not Me.ReceiveOnlyCase(iBeam, iGroup) Then OnNo9_5B(New ResultEventArgs(vNotice, vBeam, vGroup, iNotice, iBeam, iGroup, freq))
									End If
								End If
								' Cancellation is checked per group pair only inside the provision
								' branch. The beam-level check further down covers the other
								' paths.
								ct.ThrowIfCancellationRequested()
							End If
						Next iGroup
					Next vGroup
				End If
				CalcID += 1
				ct.ThrowIfCancellationRequested()
			Next iBeam
		Next vBeam
		' Returns True whenever it finishes. Cancellation leaves through an
		' OperationCanceledException instead.
		Return True
	End Function

	''' <summary>
	''' Returns true only for uplink beams whose group classes are all FR23 or FR25. An empty class
	''' list also returns true, because Except then leaves nothing.
	''' </summary>
	Private Function ReceiveOnlyCase(ByVal iBeam As FilingData.BeamData, ByVal iGroup As FilingData.GroupData) As Boolean
		If iBeam.EmissionDirection = FilingData.BeamData.typEmissionDirection.Uplink Then
			Dim classes As New List(Of FilingData.ServiceClassData.typClass)(iGroup.ServiceClassTypeList)
			Dim ReceiveOnlyClasses As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FR23, FilingData.ServiceClassData.typClass.FR25}
			Return classes.Except(ReceiveOnlyClasses).ToList.Count = 0
		Else
			Return False
		End If
	End Function
	Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
		RaiseEvent ErrorOccurred(Me, e)
	End Sub
	Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)
		RaiseEvent WarningOccurred(Me, e)
	End Sub
	Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)
		RaiseEvent MessageOccurred(Me, e)
	End Sub
	''' <summary>
	''' Overridable raisers let a subclass intercept results before subscribers see them.
	''' </summary>
	Protected Overridable Sub OnNo9_3(ByVal e As ResultEventArgs)
		RaiseEvent No9_3(Me, e)
	End Sub
	Protected Overridable Sub OnNo9_5B(ByVal e As ResultEventArgs)
		RaiseEvent No9_5B(Me, e)
	End Sub

	<Serializable>
	Public Class ResultEventArgs
		Inherits EventArgs
		Public Property vNotice As FilingData.NoticeData
		Public Property vBeam As FilingData.BeamData
		Public Property vGroup As FilingData.GroupData
		Public Property iNotice As FilingData.NoticeData
		Public Property iBeam As FilingData.BeamData
		Public Property iGroup As FilingData.GroupData
		Public Property freq As Frequencies
		''' <summary>
		''' Stores the references as passed, so handlers see the live notice, beam and group
		''' objects.
		''' </summary>
		Public Sub New(ByVal _vNotice As FilingData.NoticeData, ByVal _vBeam As FilingData.BeamData, ByVal _vGroup As FilingData.GroupData, ByVal _iNotice As FilingData.NoticeData, ByVal _iBeam As FilingData.BeamData, ByVal _iGroup As FilingData.GroupData, ByVal _freq As Frequencies)
			Me.vNotice = _vNotice
			Me.vBeam = _vBeam
			Me.vGroup = _vGroup
			Me.iNotice = _iNotice
			Me.iBeam = _iBeam
			Me.iGroup = _iGroup
			Me.freq = _freq
		End Sub
	End Class
End Class
End Namespace
