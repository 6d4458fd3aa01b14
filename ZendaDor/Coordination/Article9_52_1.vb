Imports System.Threading

Namespace Coordination
    <Serializable>
    Public Class Article9_52_1
        ''' <summary>
        ''' Marking the events NonSerialized keeps their subscribed handlers out of the serialized
        ''' state of the class.
        ''' </summary>
        <NonSerialized>
        Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized>
        Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized>
        Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)

        ''' <summary>
        ''' Each instance describes one match: the notice, beam and group on each side, plus freq,
        ''' the overlap of the two groups' frequencies.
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

            Public Sub New(_vNotice As FilingData.NoticeData, _vBeam As FilingData.BeamData, _vGroup As FilingData.GroupData,
                           _iNotice As FilingData.NoticeData, _iBeam As FilingData.BeamData, _iGroup As FilingData.GroupData,
                           _freq As Frequencies)
                vNotice = _vNotice
                vBeam = _vBeam
                vGroup = _vGroup
                iNotice = _iNotice
                iBeam = _iBeam
                iGroup = _iGroup
                freq = _freq
            End Sub
        End Class

        <NonSerialized>
        Public Event No9_52_1 As EventHandler(Of ResultEventArgs)

        ''' <summary>
        ''' Returns True in every completed case, whether or not any match was raised; cancellation
        ''' ends the run with an exception instead.
        ''' </summary>
        Public Function Run(vNotice As FilingData.NoticeData, iNotice As FilingData.NoticeData, objProgress As IProgress(Of ProgressEventArgs),
                            ct As Threading.CancellationToken) As Boolean

            Dim cptVal As Integer = 0
            ' The total is the number of beam pairs, e.g. 3 beams against 4 gives 12. With no
            ' beams on either side the loops never run, so the progress division is never reached.
            Dim maxVal As Integer = vNotice.Beams.Count * iNotice.Beams.Count

            ' The scan runs only for reason S, or for reason N on a NonGeo notice whose extra data
            ' exists and has an empty ProvisionDescription; otherwise nothing is raised.
            If (vNotice.NotificationReason = FilingData.NoticeData.typNotificationReason.N AndAlso
                    vNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo AndAlso
                    Not vNotice.NoticeExtraData Is Nothing AndAlso vNotice.NoticeExtraData.ProvisionDescription = "") OrElse
               vNotice.NotificationReason = FilingData.NoticeData.typNotificationReason.S Then
                For Each vBeam In vNotice.Beams
                    For Each iBeam In iNotice.Beams
                        ' Progress is reported before each pair is processed, so with 12 pairs the
                        ' last report is CInt(100 * 11 / 12) = 92.
                        If Not objProgress Is Nothing Then objProgress.Report(New ProgressEventArgs(CInt(100 * cptVal / maxVal), ""))

                        ' Beam-level overlap filters pairs cheaply before any group-level
                        ' intersection is computed.
                        If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                            For Each vGroup In vBeam.Groups
                                ' Under reason N every group qualifies; under reason S only groups
                                ' whose Provision contains "9.1/IA".
                                If vNotice.NotificationReason = FilingData.NoticeData.typNotificationReason.N OrElse vGroup.Provision.Contains("9.1/IA") Then
                                    For Each iGroup In iBeam.Groups
                                        Dim f = vGroup.ToFrequencies(True).Intersect(iGroup.ToFrequencies(True))
                                        ' One event is raised for each group pair with a non-empty
                                        ' intersection, so a single beam pair can produce several
                                        ' results.
                                        If f.Data.Count > 0 Then OnNo9_52_1(New ResultEventArgs(vNotice, vBeam, vGroup, iNotice, iBeam, iGroup, f))

                                        ct.ThrowIfCancellationRequested()
                                    Next
                                End If
                            Next
                        End If
                        ' The counter advances for every beam pair, overlapping or not, keeping
                        ' progress proportional to pairs visited.
                        cptVal += 1

                        ct.ThrowIfCancellationRequested()
                    Next
                Next
            End If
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

        Protected Overridable Sub OnNo9_52_1(ByVal e As ResultEventArgs)
            RaiseEvent No9_52_1(Me, e)
        End Sub

    End Class

End Namespace
