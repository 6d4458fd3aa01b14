Namespace Coordination
''' <summary>
''' Finds every frequency overlap between the group pairs of two notices and reports each one
''' through No11_28_1. The events are NonSerialized, so a serialized copy carries no handlers.
''' </summary>
<Serializable>
Public Class Article11_28_1
    <NonSerialized>
    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
	<NonSerialized>
	Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
	<NonSerialized>
	Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
	<NonSerialized>
	Public Event No11_28_1 As EventHandler(Of ResultEventArgs)

	''' <summary>
	''' Uses the same pairing as the resolution check, but with no provision filter: every group
	''' pair with a nonempty frequency intersection is reported. Cancelling throws
	''' OperationCanceledException.
	''' </summary>
	Public Function Run(ByVal vNotice As FilingData.NoticeData, ByVal iNotice As FilingData.NoticeData, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As Boolean
		Dim CalcID As Integer = 0
		' Counts beam pairs, not group pairs. For example, 2 and 4 beams give 8, so progress rises
		' by 12.5 per pair.
		Dim NbCalc As Integer = vNotice.Beams.Count * iNotice.Beams.Count

		' calculations
		If iNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo AndAlso iNotice.NoticeExtraData.ProvisionDescription = "" Then
			' Reached only for a non-geostationary iNotice with an empty provision description.
			' Any other notice goes straight to returning True, with no reports and no progress.
			For Each vBeam In vNotice.Beams
				For Each iBeam In iNotice.Beams
					' The last report is (NbCalc-1)/NbCalc. Empty beam lists skip the loop, so a
					' zero NbCalc is never divided by.
					If Not objProgress Is Nothing Then objProgress.Report(New ProgressEventArgs(CInt(100 * CalcID / NbCalc), ""))
					' The beam-level overlap test skips the group frequency intersections for beam
					' pairs that do not overlap.
					If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
						For Each vGroup In vBeam.Groups
							For Each iGroup In iBeam.Groups
								Dim freq As Frequencies = vGroup.ToFrequencies(True).Intersect(iGroup.ToFrequencies(True))
								If freq.Data.Count > 0 Then OnNo11_28_1(New ResultEventArgs(vNotice, vBeam, vGroup, iNotice, iBeam, iGroup, freq))
								' Cancellation is checked after each group pair, so reports raised
								' before it stay delivered.
								ct.ThrowIfCancellationRequested()
							Next iGroup
						Next vGroup
					End If
					CalcID += 1
					ct.ThrowIfCancellationRequested()
				Next iBeam
			Next vBeam
		End If
		' True is returned both after all beam pairs are checked and when the notice condition
		' skipped the loops.
		Return True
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
	''' RaiseEvent runs the handlers synchronously, so Run waits for each handler before it moves to
	''' the next group pair.
	''' </summary>
	Protected Overridable Sub OnNo11_28_1(ByVal e As ResultEventArgs)
		RaiseEvent No11_28_1(Me, e)
	End Sub
	''' <summary>
	''' This nested type has the same name as the resolution class's ResultEventArgs, so handlers
	''' must take Article11_28_1.ResultEventArgs.
	''' </summary>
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
