' Wraps one ITUAPI GIMS GSO_Data record as an AG/GSO space station, answering gain lookups by
' longitude through the record's Interpolate method, one longitude at a time or as a batch. All
' behaviour rests on the Data field, which the constructor or PopulateFromGIMS sets, Clone copies
' through Data.Clone, and MoveOrbitalPosition shifts on a clone. GainGSO and lstGainGSO raise
' AGGSO_SpaceStationException when Data is Nothing. ObscuredZone, InObscuredZone and
' OrbitalPosition read Data directly, so it must be set before they are called.
Imports ITUAPI
Imports ZendaDor.Coordination

Namespace AGGSO_SpaceStation
    <Serializable()>
    Public Class Custom
        Implements interfaceSpaceStationAGGSO

        Public Name As String = "Custom AG/GSO Data"
        Public Data As ITUAPI.GIMS.GSO_Data

        Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationAGGSO.blnCoPolar

        Public Sub New()
        End Sub

        Public Sub New(_data As ITUAPI.GIMS.GSO_Data, Optional _blnCoPolar As Boolean = True)
            blnCoPolar = _blnCoPolar
            Data = _data
        End Sub

        ''' <summary>
        ''' Two Custom objects match when the polarisation flag, Name and Data all agree. Data
        ''' agrees when both sides are Nothing or Data.Equals holds, and Nothing on only one side
        ''' makes them differ.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is Custom Then
                Dim aCustom As Custom = CType(obj, Custom)

                If blnCoPolar <> aCustom.blnCoPolar Then
                    Return False
                End If

                If Not Name = aCustom.Name Then
                    Return False
                End If

                If Not Data Is Nothing AndAlso Not aCustom.Data Is Nothing Then
                    If Data.Equals(aCustom.Data) = False Then
                        Return False
                    End If
                ElseIf Not Data Is Nothing OrElse Not aCustom.Data Is Nothing Then
                    Return False
                End If

                Return True
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        Public Function GainGSO(ByVal longitude As Single) As Single? Implements interfaceSpaceStationAGGSO.GainGSO
            If Data Is Nothing Then Throw New AGGSO_SpaceStationException("No AG/GSO Data")

            Return Data.Interpolate(longitude)
        End Function

        ''' <summary>
        ''' Returns one entry per input longitude, in input order, with Nothing where Interpolate
        ''' gives no value. When Data has no points at all, the whole result is Nothing instead of a
        ''' list.
        ''' </summary>
        Public Function lstGainGSO(ByVal points As System.Collections.Generic.List(Of Single), ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As System.Collections.Generic.List(Of Single?) Implements interfaceSpaceStationAGGSO.lstGainGSO
            If Data Is Nothing Then Throw New AGGSO_SpaceStationException("No AG/GSO Data")
            If Data.points Is Nothing Then Return Nothing

            Dim _lst As New List(Of Single?)

            ' The divisor is clamped to 1 so that lists of zero or one point cannot divide by
            ' zero. For 11 points it is 10, so index 5 reports 50% and the last index reports
            ' 100%.
            Dim totalProgress As Integer = points.Count - 1
            If totalProgress < 1 Then totalProgress = 1

            For index As Integer = 0 To points.Count - 1
                If Not objProgress Is Nothing Then objProgress.Report(New ProgressEventArgs(CInt(((100 * index) / totalProgress)), ""))

                Dim sngGain As Single? = Data.Interpolate(points.Item(index))

                If sngGain.HasValue Then
                    _lst.Add(New Single?(sngGain.Value))
                Else
                    _lst.Add(Nothing)

                End If

                ' Cancellation is checked after each point's result is added. A cancelled run
                ' throws, and the partly built list is discarded.
                ct.ThrowIfCancellationRequested()


            Next

            Return _lst
        End Function

        ''' <summary>
        ''' Data is copied through its own Clone only when present, so a copy of an empty station
        ''' also has Data Nothing.
        ''' </summary>
        Public Function Clone() As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.Clone
            Dim _new As New Custom

            With _new
                .Name = Me.Name
                .blnCoPolar = Me.blnCoPolar

                If Not Me.Data Is Nothing Then
                    .Data = Me.Data.Clone
                End If
            End With

            Return _new
        End Function

        Public Overrides Function ToString() As String Implements interfaceSpaceStationAGGSO.ToString
            Return Name
        End Function

        Public Function Test() As String Implements interfaceSpaceStationAGGSO.Test
            If Data Is Nothing Then
                Return "No AG/GSO data found"
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' The co-polar diagram set for the notice, beam and direction is checked for a GSO diagram
        ''' first, and GSO data is loaded only then; otherwise Data is cleared. clsGIMS is closed in
        ''' Finally on every path, and any exception is rethrown unchanged.
        ''' </summary>
        Public Sub PopulateFromGIMS(clsGIMS As ITUAPI.GIMS, noticeID As Integer, beamName As String, direction As ITUAPI.GIMS.Direction, db As ITUAPI.GIMS.GIMSDB)
            'Open database
            db.Open(clsGIMS)
            Try
                If clsGIMS.RetrieveDiagrams(noticeID, beamName, direction, ITUAPI.GIMS.Polarisation.Co).GSO Then
                    Data = clsGIMS.RetrieveGSOData(noticeID, beamName, direction, ITUAPI.GIMS.Polarisation.Co)
                Else
                    Data = Nothing
                End If
            Catch ex As Exception
                Throw
            Finally
                clsGIMS.Close()
            End Try
        End Sub

        Public Function ObscuredZone() As PointF? Implements interfaceSpaceStationAGGSO.ObscuredZone
            Return Data.ObscuredZone
        End Function

        Public Function InObscuredZone(ByVal lng As Single) As Boolean Implements interfaceSpaceStationAGGSO.InObscuredZone
            Return Data.InObscuredZone(lng)
        End Function

        Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAGGSO.OrbitalPosition
            Return Data.sat_pos
        End Function

        ''' <summary>
        ''' The new orbital location is applied to the clone's Data, never to this object's.
        ''' </summary>
        Public Function MoveOrbitalPosition(ByVal sngPos As Single) As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.MoveOrbitalPosition
            Dim _new As Custom = CType(Me.Clone, Custom)
            _new.Data.MoveOrbitalLocation(sngPos)
            Return _new
        End Function

        ''' <summary>
        ''' Returns this same instance rather than a copy, so callers that change the result change
        ''' this object.
        ''' </summary>
        Public Function ToCustom(Optional ByRef strError As String = "") As Custom Implements interfaceSpaceStationAGGSO.ToCustom
            Return Me
        End Function
    End Class
End Namespace
