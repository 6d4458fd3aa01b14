' Wraps one beam stored in an ITU GIMS database so it can serve as a space station antenna. Gains
' come from the ITU shaped-beam API and contour data from the GIMS API, both reached through the
' shared Main.ITU_SHAPEDBEAM and Main.ITU_GIMS objects. Each gain query runs the same sequence:
' open the shaped-beam API, register the custom database if the beam lives in one, and call
' AntGainEx with the stored beam identity and the chosen polarisation. A Finally block then
' unregisters the database and closes the API. Results are relative gains, optionally offset by a
' maximum gain, with Nothing for points the API flags. Orbit moves and AGGSO conversion go through
' a Custom built by ToCustom.
Imports System.Collections.Generic

Namespace Antenna_SpaceStation
<Serializable()> Public Class GIMS
    Implements interfaceSpaceStationAntenna

    ''' <summary>
    ''' Database descriptor for the beam. When its dataSource is CustomGIMSDB, its Path and Name are
    ''' registered with the shaped-beam API for the span of each gain call and removed afterwards.
    ''' </summary>
    Public GIMSDB As New ITUAPI.GIMS.GIMSDB
    ''' <summary>
    ''' NoticeID through NotificationReason, together with Direction, identify the beam and are
    ''' passed unchanged to every AntGainEx call. NoticeID, Beam and Direction also address the GIMS
    ''' contour and position lookups.
    ''' </summary>
    Public NoticeID As Integer
    Public SatelliteNetworkName As String
    Public Admin As String
    Public Beam As String
    Public Direction As ITUAPI.SHAPEDBEAM.Direction
    Public NotificationReason As String
    ''' <summary>
    ''' True selects co-polar gain and False selects cross-polar gain in every API call.
    ''' </summary>
    Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationAntenna.blnCoPolar

    'cached for faster operations
    <NonSerialized>
    Private strTest As String
    <NonSerialized>
    Private cachedTest As Boolean = False
    <NonSerialized>
    Private cachedCustom As Custom = Nothing

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Clones the database descriptor so later changes to the caller's GIMSDB do not reach this
    ''' antenna.
    ''' </summary>
    Public Sub New(_gimsDB As ITUAPI.GIMS.GIMSDB, _noticeID As Integer, _networkName As String, _admin As String, _beam As String, _direction As ITUAPI.SHAPEDBEAM.Direction, _ntfrsn As String, Optional _blnCoPolar As Boolean = True)
        MyBase.New()
        GIMSDB = _gimsDB.Clone()
        NoticeID = _noticeID
        SatelliteNetworkName = _networkName
        Admin = _admin
        Beam = _beam
        Direction = _direction
        NotificationReason = _ntfrsn
        blnCoPolar = _blnCoPolar
    End Sub

    ''' <summary>
    ''' Builds a Custom antenna from the beam's GIMS contour data. A failure comes back as Nothing,
    ''' with the reason in strError (a missing GIMS link or a GIMSException message), so callers
    ''' must check strError rather than catch. blnIgnoreCache forces a fresh build even when a
    ''' cached Custom exists.
    ''' </summary>
    Public Function ToCustom(Optional ByRef strError As String = "", Optional ByVal blnIgnoreCache As Boolean = False) As Custom
        If (cachedCustom Is Nothing OrElse blnIgnoreCache = True) Then
            If Main.ITU_GIMS Is Nothing Then
                strError = "Link to the ITU GIMS software is missing, or not functioning correctly."
                Return Nothing
            End If
            Dim objCustom As New Custom
            objCustom.blnCoPolar = blnCoPolar
            Try
                'make sure the GIMS cached contour data is available for use
                Select Case Me.Direction
                    Case ITUAPI.SHAPEDBEAM.Direction.Uplink
                        objCustom.PopulateFromGIMS(Main.ITU_GIMS, NoticeID, Beam, ITUAPI.GIMS.Direction.Uplink, Me.GIMSDB)
                    Case Else
                        objCustom.PopulateFromGIMS(Main.ITU_GIMS, NoticeID, Beam, ITUAPI.GIMS.Direction.Downlink, Me.GIMSDB)
                End Select

                Return objCustom
            Catch ex As ITUAPI.GIMS.GIMSException
                strError = ex.Message
                Return Nothing
            End Try
        Else
            ' A clone is handed out so callers cannot alter the cached instance.
            Return CType(cachedCustom.Clone, Custom)
        End If
    End Function

    ''' <summary>
    ''' Equal only when all eight beam fields match, with GIMSDB compared through its own Equals.
    ''' Any non-GIMS object falls back to the base reference comparison.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is GIMS Then
            Dim t As GIMS = CType(obj, GIMS)

            If Not blnCoPolar.Equals(t.blnCoPolar) Then Return False
            If Not GIMSDB.Equals(t.GIMSDB) Then Return False
            If Not NoticeID.Equals(t.NoticeID) Then Return False
            If Not SatelliteNetworkName.Equals(t.SatelliteNetworkName) Then Return False
            If Not Admin.Equals(t.Admin) Then Return False
            If Not Beam.Equals(t.Beam) Then Return False
            If Not Direction.Equals(t.Direction) Then Return False
            If Not NotificationReason.Equals(t.NotificationReason) Then Return False

            Return True
        Else
            Return MyBase.Equals(obj)
        End If
    End Function

    ''' <summary>
    ''' Splits the gain query into chunks of at most 1000 points, so progress can be reported and
    ''' cancellation checked between API calls. For 2500 points, Ceiling(2500/1000) gives 3 chunks
    ''' of 1000, 1000 and 500. Returns one entry per input point, in input order. An empty or
    ''' Nothing list returns an empty list without opening the API. Gains are relative; the caller
    ''' applies gainMax.
    ''' </summary>
    Private Function RetrieveGIMSGainInChunks(ByVal points As System.Collections.Generic.List(Of System.Drawing.PointF), ByVal typ As typGain, ByVal objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As System.Collections.Generic.List(Of Single?)
        Dim intMaxChunkSize As Integer = 1000
        Dim lstGain As New List(Of Single?)

        If points Is Nothing OrElse points.Count = 0 Then Return lstGain

        Try
            ' Opened once for all chunks. The Finally block unregisters the custom database and
            ' closes the API even when cancellation throws.
            Main.ITU_SHAPEDBEAM.Open()

            If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.AddDB(Me.GIMSDB.Path, Me.GIMSDB.Name)

            Dim intPointsProcessed As Integer = 0
            Dim intChunkCount As Integer = CType(Math.Ceiling(points.Count / intMaxChunkSize), Integer)
            Dim intTotalPointsCount As Integer = points.Count
            For intChunk As Integer = 0 To intChunkCount - 1
                ' Reported before each chunk is processed, so with 2500 points the reports are 0,
                ' 100*1000/2500 = 40 and 80.
                If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(CType(100 * intPointsProcessed / intTotalPointsCount, Integer), ""))

                Dim _lstPoints As New List(Of System.Drawing.PointF)
                Dim _arrGain(0) As Single
                Dim _arrConv(0) As Integer

                ' Copies the next slice of points. The shared counter carries over between chunks,
                ' so no point is taken twice.
                For intPointIndexInChunk As Integer = 0 To intMaxChunkSize - 1
                    If intPointsProcessed >= points.Count Then Exit For
                    _lstPoints.Add(points(intPointsProcessed))
                    intPointsProcessed += 1
                Next

                Dim _polar As ITUAPI.SHAPEDBEAM.Polarisation = ITUAPI.SHAPEDBEAM.Polarisation.Co
                If Not blnCoPolar Then _polar = ITUAPI.SHAPEDBEAM.Polarisation.Cross

                ' IgnorePointingAndRotationalError is sent to the API as Interferer, exactly like
                ' typGain.Interferer.
                Select Case typ
                    Case typGain.Wanted
                        Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Wanted, _lstPoints.ToArray, _arrGain, _arrConv)
                    Case typGain.Interferer
                        Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Interferer, _lstPoints.ToArray, _arrGain, _arrConv)
                    Case typGain.IgnorePointingAndRotationalError
                        Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Interferer, _lstPoints.ToArray, _arrGain, _arrConv)
                End Select

                ' A zero status marks a valid gain. Any other value records Nothing, so the output
                ' stays aligned with the input points.
                For i As Integer = 0 To _lstPoints.Count - 1
                    If _arrConv(i) = 0 Then
                        lstGain.Add(_arrGain(i))
                    Else
                        lstGain.Add(Nothing)
                    End If
                Next

                ' Checked after each chunk, so up to one chunk of API work still finishes after
                ' cancellation is requested.
                ct.ThrowIfCancellationRequested()
            Next

        Catch ex As ITUAPI.SHAPEDBEAM.ShapedBeamException
            ' Shaped-beam errors are rethrown as the antenna-level exception type, with the API
            ' message quoted.
            Throw New Antenna_SpaceStationException("ITU Shaped Beam API reported the following error: '" & ex.Message & "'")
        Finally
            If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.RemoveDB(Me.GIMSDB.Path, Me.GIMSDB.Name)
            Main.ITU_SHAPEDBEAM.Close()
        End Try

        Return lstGain
    End Function

    ''' <summary>
    ''' Single-point gain through AntGainEx. With gainMax set, the result is gainMax plus the
    ''' relative gain; for example, 40 and -3 give 37. Without gainMax, the relative gain alone is
    ''' returned. Nothing is returned when the API marks the point with a non-zero status.
    ''' </summary>
    Public Function Gain(ByVal gainMax As Single?, ByVal location As PointF, ByVal typ As typGain) As Single? Implements interfaceSpaceStationAntenna.Gain
        If Main.ITU_SHAPEDBEAM Is Nothing Then Throw New Antenna_SpaceStationException("ITU Shaped Beam API is not initialized.")

        Dim points(0) As PointF
        points(0) = location
        Dim gains(0) As Single
        Dim conv(0) As Integer

        Try
            Main.ITU_SHAPEDBEAM.Open()

            If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.AddDB(Me.GIMSDB.Path, Me.GIMSDB.Name)

            Dim _polar As ITUAPI.SHAPEDBEAM.Polarisation = ITUAPI.SHAPEDBEAM.Polarisation.Co
            If Not blnCoPolar Then _polar = ITUAPI.SHAPEDBEAM.Polarisation.Cross

            Select Case typ
                Case typGain.Wanted
                    Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Wanted, points, gains, conv)
                Case typGain.Interferer
                    Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Interferer, points, gains, conv)
                Case typGain.IgnorePointingAndRotationalError
                    Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Interferer, points, gains, conv)
            End Select

        Catch ex As ITUAPI.SHAPEDBEAM.ShapedBeamException
            Throw New Antenna_SpaceStationException("ITU Shaped Beam API reported the following error: '" & ex.Message & "'")
        Finally
            If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.RemoveDB(Me.GIMSDB.Path, Me.GIMSDB.Name)
            Main.ITU_SHAPEDBEAM.Close()
        End Try

        If conv(0) = 0 Then
            If gainMax.HasValue Then
                Return gainMax + gains(0)
            Else
                Return gains(0)
            End If
        Else
            Return Nothing
        End If
    End Function

    'more efficient batched calculation for large numbers of points
    Public Function lstGain(ByVal gainMax As Single?, ByVal points As System.Collections.Generic.List(Of PointF), ByVal typ As typGain) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        If Main.ITU_SHAPEDBEAM Is Nothing Then Throw New Antenna_SpaceStationException("ITU Shaped Beam API is not initialized.")
        Dim lstGains As New List(Of Single?)

        If points Is Nothing OrElse points.Count = 0 Then Return lstGains

        Dim _points() As PointF = points.ToArray
        Dim _gains(0) As Single
        Dim _convs(0) As Integer

        Dim _polar As ITUAPI.SHAPEDBEAM.Polarisation = ITUAPI.SHAPEDBEAM.Polarisation.Co
        If Not blnCoPolar Then _polar = ITUAPI.SHAPEDBEAM.Polarisation.Cross

        Try
            Main.ITU_SHAPEDBEAM.Open()
            If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.AddDB(Me.GIMSDB.Path, Me.GIMSDB.Name)

            Select Case typ
                Case typGain.Wanted
                    Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Wanted, _points, _gains, _convs)
                Case typGain.Interferer
                    Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Interferer, _points, _gains, _convs)
                Case typGain.IgnorePointingAndRotationalError
                    Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, _polar, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Interferer, _points, _gains, _convs)
            End Select

            For i As Integer = 0 To _points.Count - 1
                If _convs(i) = 0 Then
                    lstGains.Add(_gains(i))
                Else
                    lstGains.Add(Nothing)
                End If
            Next

        Catch ex As ITUAPI.SHAPEDBEAM.ShapedBeamException
            Throw New Antenna_SpaceStationException("ITU Shaped Beam API reported the following error: '" & ex.Message & "'")
        Finally
            If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.RemoveDB(Me.GIMSDB.Path, Me.GIMSDB.Name)
            Main.ITU_SHAPEDBEAM.Close()
        End Try

        ' gainMax is added after the API call and only to points that have a value; Nothing
        ' entries stay Nothing.
        If gainMax.HasValue Then
            For i As Integer = 0 To lstGains.Count - 1
                If lstGains(i) IsNot Nothing Then lstGains(i) = lstGains(i) + gainMax
            Next
        End If

        Return lstGains
    End Function
    ''' <summary>
    ''' Gives the same result as the three-argument overload, but the points go through
    ''' RetrieveGIMSGainInChunks. This lets it report progress and lets cancellation stop the query
    ''' with OperationCanceledException.
    ''' </summary>
    Public Function lstGain(ByVal gainMax As Single?, ByVal points As System.Collections.Generic.List(Of PointF), ByVal typ As typGain, objProgress As IProgress(Of Coordination.ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        If Main.ITU_SHAPEDBEAM Is Nothing Then Throw New Antenna_SpaceStationException("ITU Shaped Beam API is not initialized.")
        Dim lstGains As New List(Of Single?)
        If points Is Nothing OrElse points.Count = 0 Then Return lstGains

        lstGains = RetrieveGIMSGainInChunks(points, typ, objProgress, ct)

        If gainMax.HasValue Then
            For i As Integer = 0 To lstGains.Count - 1
                If lstGains(i) IsNot Nothing Then lstGains(i) = lstGains(i) + gainMax
            Next
        End If

        Return lstGains
    End Function

    Public Overloads Function ToString() As String Implements interfaceSpaceStationAntenna.ToString
        Return "GIMS Beam Data"
    End Function

    ''' <summary>
    ''' Reads the satellite's orbital position from GIMS for this beam, always asking for the
    ''' co-polar diagram type. Returns 0 when GIMS raises a GIMSException or when Direction is
    ''' neither Uplink nor Downlink, so a result of 0 may mean either case.
    ''' </summary>
    Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAntenna.OrbitalPosition
        Try
            Me.GIMSDB.Open(Main.ITU_GIMS)
            Dim pol As ITUAPI.GIMS.Polarisation = ITUAPI.GIMS.Polarisation.Co
            If Not blnCoPolar Then pol = ITUAPI.GIMS.Polarisation.Cross
            Select Case Me.Direction
                Case ITUAPI.SHAPEDBEAM.Direction.Uplink
                    Return Main.ITU_GIMS.RetrieveSatellitePosition(Me.NoticeID, Me.Beam, ITUAPI.GIMS.Direction.Uplink, pol, "", ITUAPI.GIMS.DiagramType.CO_DIAG)
                Case ITUAPI.SHAPEDBEAM.Direction.Downlink
                    Return Main.ITU_GIMS.RetrieveSatellitePosition(Me.NoticeID, Me.Beam, ITUAPI.GIMS.Direction.Downlink, pol, "", ITUAPI.GIMS.DiagramType.CO_DIAG)
            End Select
        Catch ex As ITUAPI.GIMS.GIMSException
        Finally
            ' ITU_GIMS is closed on every path, including after a successful return.
            Main.ITU_GIMS.Close()
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Copies every beam field and clones GIMSDB. The cached test result and Custom are not carried
    ''' over, so the copy rebuilds them on demand.
    ''' </summary>
    Public Function Clone() As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.Clone
        Return New GIMS With {.GIMSDB = Me.GIMSDB.Clone,
                      .NoticeID = Me.NoticeID,
                      .SatelliteNetworkName = Me.SatelliteNetworkName,
                      .Admin = Me.Admin,
                      .Beam = Me.Beam,
                      .Direction = Me.Direction,
                      .NotificationReason = Me.NotificationReason,
                      .blnCoPolar = Me.blnCoPolar}
    End Function

    ''' <summary>
    ''' Checks that both ITU APIs are present and that the beam can be queried, by asking for the
    ''' wanted gain at point (0, 0). Returns an empty string on success and a message otherwise. The
    ''' outcome is cached after the first run, so later changes to the fields or the API state are
    ''' not seen.
    ''' </summary>
    Public Function Test() As String Implements interfaceSpaceStationAntenna.Test
        If Not Me.cachedTest Then
            If Main.ITU_GIMS Is Nothing Then
                Me.strTest = "ITU GIMS software not installed, or not working correctly."
            ElseIf Main.ITU_SHAPEDBEAM Is Nothing Then
                Me.strTest = "ITU SHAPEDBEAM software not installed, or not working correctly."
            Else
                Dim points(0) As PointF
                points(0) = New PointF(0, 0)
                Dim gains(0) As Single
                Dim conv(0) As Integer

                Try
                    Main.ITU_SHAPEDBEAM.Open()

                    If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.AddDB(Me.GIMSDB.Path, Me.GIMSDB.Name)
                    If blnCoPolar Then
                        Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, ITUAPI.SHAPEDBEAM.Polarisation.Co, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Wanted, points, gains, conv)
                    Else
                        Main.ITU_SHAPEDBEAM.AntGainEx(Me.NoticeID, Me.SatelliteNetworkName, Me.Admin, Me.Beam, Me.Direction, ITUAPI.SHAPEDBEAM.Polarisation.Cross, Me.NotificationReason, ITUAPI.SHAPEDBEAM.Wanted.Wanted, points, gains, conv)
                    End If

                    Me.strTest = ""
                Catch ex As ITUAPI.SHAPEDBEAM.ShapedBeamException
                    ' Only ShapedBeamException becomes a message. Other exceptions propagate and
                    ' leave cachedTest False, so the probe runs again on the next call.
                    Me.strTest = "ITU Shaped Beam API reported the following error: '" & ex.Message & "'"
                Finally
                    If Me.GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then Main.ITU_SHAPEDBEAM.RemoveDB(Me.GIMSDB.Path, Me.GIMSDB.Name)
                    Main.ITU_SHAPEDBEAM.Close()
                End Try
                Me.cachedTest = True
            End If
        End If
        Return strTest
    End Function

    ''' <summary>
    ''' Converts to Custom, then moves a clone of it to sngPos. Returns Nothing if the conversion
    ''' reported an error.
    ''' </summary>
    Public Function MoveOrbitalPosition(ByVal sngPos As Single) As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.MoveOrbitalPosition
        Dim strError As String = ""
        Dim obj As Custom = ToCustom(strError)
        If strError = "" Then
            Return CType(obj.Clone, Custom).MoveOrbitalPosition(sngPos)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Explicit ICloneable member that delegates to the typed Clone.
    ''' </summary>
    Public Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' The AGGSO form comes from the Custom conversion with the given maxGain; a conversion error
    ''' yields Nothing.
    ''' </summary>
    Public Function ToAGGSO(ByVal maxGain As Single) As AGGSO_SpaceStation.interfaceSpaceStationAGGSO Implements interfaceSpaceStationAntenna.ToAGGSO
        Dim strError As String = ""
        Dim obj As Custom = ToCustom(strError)
        If strError = "" Then
            Return obj.ToAGGSO(maxGain)
        End If
        Return Nothing
    End Function
End Class
End Namespace
