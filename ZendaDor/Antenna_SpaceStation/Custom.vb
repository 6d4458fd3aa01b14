' Computes the gain of a space-station antenna beam at ground points, from contour or formula beam
' data that is either supplied or loaded from GIMS. Gain and lstGain take one of two paths: they
' write Data as GXT text to a temporary file and query ITU_SHAPEDBEAM, or they interpolate
' in-process. The in-process path projects points into a Hodocentric plane centred on the
' satellite longitude. Formula beams then go through FormulaInterpolation and ITU_APL, and contour
' beams through ToProjection, GeneralInterpolation and its Method2 fallback. All paths read the
' shared Data, blnCoPolar and blnUseGXTGainLookup, so Data must be set by the constructor or
' PopulateFromGIMS before any gain call. Clone and MoveOrbitalPosition return independent copies.
Imports ITUAPI

Namespace Antenna_SpaceStation
    <Serializable>
    Public Class Custom
        Implements interfaceSpaceStationAntenna


        ''' <summary>
        ''' Polarisation selector read by PopulateFromGIMS, GXT file construction and formula gain:
        ''' True picks co-polar data and patterns, False cross-polar.
        ''' </summary>
        Private _blnCoPolar As Boolean = True
        ''' <summary>
        ''' Beam description read by every gain path; it becomes Nothing when PopulateFromGIMS finds
        ''' no gain contour, after which Gain and lstGain throw and OrbitalPosition fails.
        ''' </summary>
        Public Data As ITUAPI.GIMS.Contour_Data
        ''' <summary>
        ''' When True, gains come from ITU_SHAPEDBEAM reading a temporary GXT file built from Data;
        ''' when False, they are interpolated in this class.
        ''' </summary>
        Public blnUseGXTGainLookup As Boolean = False

        Public Property blnCoPolar As Boolean Implements interfaceSpaceStationAntenna.blnCoPolar
            Get
                Return _blnCoPolar
            End Get
            Set(value As Boolean)
                _blnCoPolar = value
            End Set
        End Property

        Public Sub New()
            'Used for cloning
        End Sub

        ''' <summary>
        ''' Stores a clone of the supplied data, so later changes by the caller do not reach this
        ''' antenna; _Data must not be Nothing because Clone is called on it directly.
        ''' </summary>
        Public Sub New(_Data As ITUAPI.GIMS.Contour_Data,
                       Optional _blnUseGXTLookup As Boolean = False,
                       Optional _blnCoPolar As Boolean = True)

            Data = _Data.Clone()
            blnUseGXTGainLookup = _blnUseGXTLookup
            blnCoPolar = _blnCoPolar
        End Sub

        ''' <summary>
        ''' Loads Data from a GIMS database for one notice, beam and direction, with polarisation
        ''' taken from blnCoPolar, so set blnCoPolar before calling. The diagrams are read first
        ''' only to learn whether a gain contour exists.
        ''' </summary>
        Public Sub PopulateFromGIMS(clsGIMS As ITUAPI.GIMS, noticeID As Integer, beamName As String, direction As ITUAPI.GIMS.Direction, db As ITUAPI.GIMS.GIMSDB)
            Try
                db.Open(clsGIMS)

                Dim objDiagrams As ITUAPI.GIMS.Diagrams

                If blnCoPolar = True Then
                    objDiagrams = clsGIMS.RetrieveDiagrams(noticeID, beamName, direction, ITUAPI.GIMS.Polarisation.co)
                Else
                    'Retrieve the X-pol data
                    objDiagrams = clsGIMS.RetrieveDiagrams(noticeID, beamName, direction, ITUAPI.GIMS.Polarisation.cross)
                End If

                ' Without a gain contour Data becomes Nothing, leaving the antenna unable to give
                ' a gain until Data is set again.
                If objDiagrams.GainContour = True Then
                    If blnCoPolar Then
                        Data = clsGIMS.RetrieveCOData(noticeID, beamName, direction, ITUAPI.GIMS.Polarisation.co)
                    Else
                        Data = clsGIMS.RetrieveCOData(noticeID, beamName, direction, ITUAPI.GIMS.Polarisation.cross)
                    End If
                Else
                    Data = Nothing
                End If

            Catch ex As Exception
                ' The bare Throw keeps the original exception and stack trace; the Finally below
                ' still runs.
                Throw

            Finally
                ' Runs on success and failure alike, so the GIMS connection is released either
                ' way.
                clsGIMS.Close()

            End Try
        End Sub

        ''' <summary>
        ''' Two Custom instances are equal when both flags match and their Data are either both
        ''' Nothing or equal by Contour_Data.Equals; any other object falls back to the base
        ''' comparison.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other As Custom
            If TypeOf obj Is Custom Then
                other = CType(obj, Custom)
                If blnCoPolar <> other.blnCoPolar Then
                    Return False
                ElseIf blnUseGXTGainLookup <> other.blnUseGXTGainLookup Then
                    Return False
                Else
                    If Data IsNot Nothing AndAlso other.Data IsNot Nothing Then
                        If Data.Equals(other.Data) = False Then Return False
                    ElseIf Data IsNot Nothing OrElse other.Data IsNot Nothing Then
                        Return False
                    End If
                    Return True
                End If
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        ''' <summary>
        ''' Queries ITU_SHAPEDBEAM for many points in batches of up to 1000 and returns one entry
        ''' per input point in input order, with Nothing where the library marks a point bad. The
        ''' caller must have opened ITU_SHAPEDBEAM and owns the GXT file. Example: 2500 points give
        ''' Ceiling(2.5) = 3 chunks of 1000, 1000 and 500, with progress reported as 0, 40 and 80
        ''' percent before each chunk.
        ''' </summary>
        Private Function RetrieveGIMSGainInChunks(strGXTFile As String,
                                                 points As List(Of PointF), typ As typGain,
                                                 objProgress As IProgress(Of Coordination.ProgressEventArgs),
                                                 ct As Threading.CancellationToken) As List(Of Single?)
            Const CHUNK_SIZE As Integer = 1000

            Dim lstGain As New List(Of Single?)
            ' Empty or Nothing input returns an empty list without touching the library.
            If points Is Nothing OrElse points.Count = 0 Then Return lstGain

            Dim i As Integer = 0
            Dim numChunks = CInt(Math.Ceiling(points.Count / CHUNK_SIZE))
            ' Only Interferer maps to the interferer mode; every other typGain value, including
            ' IgnorePointingAndRotationalError, is queried as wanted.
            Dim objWanted As ITUAPI.SHAPEDBEAM.Wanted = ITUAPI.SHAPEDBEAM.Wanted.Wanted
            If typ = typGain.Interferer Then
                objWanted = ITUAPI.SHAPEDBEAM.Wanted.Interferer
            End If
            Dim numPoints As Integer = points.Count
            For chunk As Integer = 0 To numChunks - 1
                If objProgress IsNot Nothing Then
                    ' i counts the points already queried, so progress is the share finished
                    ' before this chunk.
                    objProgress.Report(New Coordination.ProgressEventArgs(CInt(100 * i / numPoints), ""))
                End If

                Dim pts As New List(Of PointF)
                Dim gains As Single() = {0}
                Dim bad As Integer() = {0}

                ' i persists across chunks, so each chunk resumes where the last one stopped, and
                ' the final chunk ends early at the end of the list.
                For x As Integer = 0 To CHUNK_SIZE - 1
                    If i >= points.Count Then Exit For
                    pts.Add(points(i))
                    i += 1
                Next


                ' Results for pts are read back by index from gains and bad; a bad value of 0
                ' marks a usable gain.
                ITU_SHAPEDBEAM.AntGainGXT(strGXTFile, objWanted, pts.ToArray, gains, bad)
                For y As Integer = 0 To pts.Count - 1
                    If bad(y) = 0 Then
                        lstGain.Add(gains(y))
                    Else
                        lstGain.Add(Nothing)
                    End If
                Next
                ' Cancellation is checked after each finished chunk, so a cancel takes effect
                ' within one chunk of work and surfaces as OperationCanceledException.
                ct.ThrowIfCancellationRequested()
            Next
            Return lstGain
        End Function

        ''' <summary>
        ''' Writes Data as GXT text to a new temporary file and returns it; the caller must delete
        ''' the file. The identifying arguments and the Downlink direction are fixed, and only
        ''' polarisation follows blnCoPolar.
        ''' </summary>
        Private Function ConstructGXTFile() As IO.FileInfo
            Dim objFI As IO.FileInfo = FileOperations.FileOperations.ConstructTempFileName("gxtlookup", "gxt")
            Dim strGXT As String = ""

            If blnCoPolar Then
                strGXT = ITU_GIMS.ConstructGXT(1, "G", "TEST", "C", "TST", ITUAPI.GIMS.Direction.Downlink, ITUAPI.GIMS.Polarisation.Co, Data, Nothing)
            Else
                strGXT = ITU_GIMS.ConstructGXT(1, "G", "TEST", "C", "TST", ITUAPI.GIMS.Direction.Downlink, ITUAPI.GIMS.Polarisation.Cross, Data, Nothing)
            End If

            ' Using closes the writer, so the file is complete before SHAPEDBEAM reads it.
            Using stm As New IO.StreamWriter(objFI.FullName)
                stm.Write(strGXT)
            End Using
            Return objFI
        End Function

        ''' <summary>
        ''' Gain of one point relative to the beam's reference, worked out in the Hodocentric
        ''' projection centred on the satellite longitude. Returns Nothing when the point is not
        ''' visible from the satellite, when the needed data is missing, or when the contour type is
        ''' none of the four listed; CA and CB types throw.
        ''' </summary>
        Private Function Interpolate(pt As PointF,
                                     blnCoPolar As Boolean,
                                     typGain As typGain) As Single?

            If Data Is Nothing Then Throw New Antenna_SpaceStationException("No contour data.")

            ' sat_pos is in degrees and the projection works in radians, so the satellite and the
            ' point are both converted first.
            Dim sngSatLon As Single = ZendaDor.Antenna.GlobalRoutines.DegToRad(Data.sat_pos)
            Dim ptRad As PointF = ZendaDor.Antenna.GlobalRoutines.PtDegToRad(pt)
            Dim proj As New Hodocentric(sngSatLon)
            Dim blnVisible As Boolean
            Dim ptProjection As PointF = proj.Project(ptRad, blnVisible)

            If blnVisible = False Then Return Nothing

            Select Case Data.typ
                Case ITUAPI.GIMS.contourType.CF
                    'Formula defined
                    If Data.ellipse IsNot Nothing Then
                        Return FormulaInterpolation(proj, Data.ellipse, ptRad, blnCoPolar, typGain)
                    Else
                        Return Nothing
                    End If
                Case ITUAPI.GIMS.contourType.CO
                    'Contours
                    If Data.bore IsNot Nothing AndAlso Data.cont IsNot Nothing Then
                        If Data.bore.Count > 0 AndAlso Data.cont.Count > 0 Then
                            ' The projected copy of the contours is rebuilt on every call here;
                            ' the list overload builds it once for all points.
                            Dim objProjection As ITUAPI.GIMS.Contour_Data = ToProjection(proj)
                            ' The minimum contour gain lets GeneralInterpolation recognise a point
                            ' lying outside the outermost contour.
                            Dim minCon As Single? = MinimumContourGain()
                            If minCon Is Nothing Then Return Nothing
                            Return GeneralInterpolation(New Geometry, proj, objProjection, ptProjection, minCon)
                        End If
                    End If

                Case ITUAPI.GIMS.contourType.CA
                    Throw New Antenna_SpaceStationException("Cannot interpolate this type of beam.")

                Case ITUAPI.GIMS.contourType.CB
                    Throw New Antenna_SpaceStationException("Cannot interpolate this type of beam.")
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' List form of Interpolate, applying the same rules to each point, but the projection,
        ''' projected contours and minimum contour gain are prepared once. Returns Nothing rather
        ''' than a list when a CF beam has no ellipse or a CO beam lacks boresights or contours.
        ''' </summary>
        Private Function Interpolate(lst As List(Of PointF),
                             blnCoPolar As Boolean,
                             typGain As typGain,
                             objProgress As IProgress(Of Coordination.ProgressEventArgs),
                             ct As Threading.CancellationToken) As List(Of Single?)

            If Data Is Nothing Then Throw New Antenna_SpaceStationException("No contour data.")

            Dim sngSatLon As Single = ZendaDor.Antenna.GlobalRoutines.DegToRad(Data.sat_pos)
            Dim proj As New Hodocentric(sngSatLon)
            Dim blnVisible As Boolean
            Dim lstResult As New List(Of Single?)

            Select Case Data.typ
                Case ITUAPI.GIMS.contourType.CF
                    'Formula defined
                    If Data.ellipse IsNot Nothing Then
                        Dim numPts = lst.Count
                        ' Progress is reported about every 1 percent of points. Example: 250
                        ' points give CInt(2.5) = 2 under banker's rounding, so every second
                        ' point; 50 points give CInt(0.5) = 0, raised to 1.
                        Dim progressChunk As Integer = Math.Max(CInt(lst.Count / 100.0), 1)
                        For x As Integer = 0 To lst.Count - 1
                            If objProgress IsNot Nothing AndAlso
                               x Mod progressChunk = 0 Then
                                objProgress.Report(New Coordination.ProgressEventArgs(CInt(100 * x / numPts), ""))
                            End If

                            Dim ptRad As PointF = ZendaDor.Antenna.GlobalRoutines.PtDegToRad(lst(x))
                            ' Only visibility is needed here, because the formula path works from
                            ' the radian point rather than its projection.
                            If proj.IsVisible(ptRad) Then
                                lstResult.Add(FormulaInterpolation(proj, Data.ellipse, ptRad, blnCoPolar, typGain))
                            Else
                                lstResult.Add(Nothing)
                            End If
                            ' Checked once per point; a default token never throws.
                            ct.ThrowIfCancellationRequested()
                        Next
                    Else
                        Return Nothing
                    End If

                Case ITUAPI.GIMS.contourType.CO
                    'Contours
                    If Data.bore IsNot Nothing AndAlso Data.cont IsNot Nothing AndAlso
                       Data.bore.Count > 0 AndAlso Data.cont.Count > 0 Then
                        ' Built once before the loop and shared by every point.
                        Dim objProjection As ITUAPI.GIMS.Contour_Data = ToProjection(proj)
                        Dim minCon As Single? = MinimumContourGain()
                        If minCon Is Nothing Then Return lstResult
                        Dim geo As New Geometry

                        Dim numPts = lst.Count
                        Dim progressChunk As Integer = Math.Max(CInt(lst.Count / 100.0), 1)
                        For x As Integer = 0 To lst.Count - 1
                            If objProgress IsNot Nothing AndAlso
                               x Mod progressChunk = 0 Then
                                objProgress.Report(New Coordination.ProgressEventArgs(CInt(100 * x / numPts), ""))
                            End If

                            Dim ptRad As PointF = ZendaDor.Antenna.GlobalRoutines.PtDegToRad(lst(x))
                            ' Projects the point and sets blnVisible in the same call; invisible
                            ' points get Nothing so the result stays aligned with the input.
                            Dim ptProjection As PointF = proj.Project(ptRad, blnVisible)
                            If blnVisible Then
                                lstResult.Add(GeneralInterpolation(geo, proj, objProjection, ptProjection, minCon))
                            Else
                                lstResult.Add(Nothing)
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next

                    Else
                        Return Nothing
                    End If

                Case ITUAPI.GIMS.contourType.CA
                    Throw New Antenna_SpaceStationException("Cannot interpolate this type of beam.")

                Case ITUAPI.GIMS.contourType.CB
                    Throw New Antenna_SpaceStationException("Cannot interpolate this type of beam.")
            End Select

            Return lstResult
        End Function

        ''' <summary>
        ''' Lowest gain among the contours, used as the level of the outermost contour. Example:
        ''' contour gains -3, -6 and -10 give -10. Returns Nothing when Data is Nothing or has no
        ''' contours; callers check that Data.cont is not Nothing, since the loop needs it.
        ''' </summary>
        Private Function MinimumContourGain() As Single?
            Dim minCon As Single? = Nothing
            If Data Is Nothing Then Return Nothing
            For Each objCont As ITUAPI.GIMS.Elements.Contour In Data.cont
                If minCon IsNot Nothing Then
                    ' The current minimum is kept unless this contour's gain is strictly lower, so
                    ' ties keep the first.
                    If Not (objCont.gain < minCon) Then Continue For
                End If
                minCon = objCont.gain
            Next
            Return minCon
        End Function

        ''' <summary>
        ''' Gain at one location: a base gain from either the GXT lookup or interpolation, offset by
        ''' gainMax when both are present. Example: gainMax 40 and a base of -3 return 37; a Nothing
        ''' gainMax returns -3 unchanged; a Nothing base returns Nothing.
        ''' </summary>
        Public Function Gain(gainMax As Single?,
                             location As PointF,
                             typ As typGain) As Single? Implements interfaceSpaceStationAntenna.Gain
            If Data Is Nothing Then
                Throw New Antenna_SpaceStationException("No Gain Data")
            End If

            Dim sngGainBase As Single?
            If blnUseGXTGainLookup Then
                ' Both library objects are checked before any file is written.
                If ITU_GIMS Is Nothing Then
                    Throw New Antenna_SpaceStationException("ITU GIMS software not installed, or not working correctly.")
                ElseIf ITU_SHAPEDBEAM Is Nothing Then
                    Throw New Antenna_SpaceStationException("ITU SHAPEDBEAM software not installed, or not working correctly.")
                Else

                    ' Builds the same temporary GXT file that ConstructGXTFile produces.
                    Dim objFI As IO.FileInfo = FileOperations.FileOperations.ConstructTempFileName("gxtlookup", "gxt")
                    Dim strGXT As String = ""

                    If blnCoPolar Then
                        strGXT = ITU_GIMS.ConstructGXT(1, "G", "TEST", "C", "TST", ITUAPI.GIMS.Direction.Downlink, ITUAPI.GIMS.Polarisation.Co, Data, Nothing)
                    Else
                        strGXT = ITU_GIMS.ConstructGXT(1, "G", "TEST", "C", "TST", ITUAPI.GIMS.Direction.Downlink, ITUAPI.GIMS.Polarisation.Cross, Data, Nothing)
                    End If

                    Using stm As New IO.StreamWriter(objFI.FullName)
                        stm.Write(strGXT)
                    End Using

                    Dim pt() As PointF = {location}
                    Dim gains() As Single = {0}
                    Dim bad() As Integer = {0}

                    Try
                        ITU_SHAPEDBEAM.Open()
                        ' typ selects the wanted or interferer mode of the lookup.
                        Select Case typ
                            Case typGain.Wanted
                                ITU_SHAPEDBEAM.AntGainGXT(objFI.FullName, SHAPEDBEAM.Wanted.Wanted, pt, gains, bad)
                            Case typGain.Interferer
                                ITU_SHAPEDBEAM.AntGainGXT(objFI.FullName, SHAPEDBEAM.Wanted.Interferer, pt, gains, bad)
                        End Select
                    Catch ex As Exception
                        ' Any failure inside the lookup is replaced by this message, and the
                        ' original exception is not kept as the inner exception.
                        Throw New Antenna_SpaceStationException("ITU SHAPEDBEAM could not retrieve gain from GXT file. Please ensure your gain contour is defined properly.")
                    Finally
                        ' Closes the library and deletes the temporary file whether or not the
                        ' lookup succeeded.
                        ITU_SHAPEDBEAM.Close()
                        If objFI.Exists Then objFI.Delete()
                    End Try

                    ' A bad value of 0 marks a usable gain; otherwise the base gain is Nothing.
                    If bad(0) = 0 Then
                        sngGainBase = gains(0)
                    Else
                        sngGainBase = Nothing
                    End If
                End If
            Else
                sngGainBase = Interpolate(location, blnCoPolar, typ)
            End If

            If gainMax IsNot Nothing AndAlso sngGainBase IsNot Nothing Then
                Return gainMax + sngGainBase
            Else
                Return sngGainBase
            End If
        End Function

        ''' <summary>
        ''' Gains for many points, either from a single ITU_SHAPEDBEAM call or by list
        ''' interpolation, with no progress reporting or cancellation. gainMax is added to each
        ''' entry that is not Nothing. Example: gainMax 40 and results {-3, Nothing, -6} give {37,
        ''' Nothing, 34}.
        ''' </summary>
        Public Function lstGain(gainMax As Single?,
                                points As List(Of PointF),
                                typ As typGain) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
            Dim lstResult As New List(Of Single?)
            If Data Is Nothing Then
                Throw New Antenna_SpaceStationException("No Gain Data")
            End If

            If blnUseGXTGainLookup Then
                Dim objFI As IO.FileInfo = ConstructGXTFile()
                Dim pt() As PointF = points.ToArray()
                Dim gains() As Single = {0}
                Dim bad() As Integer = {0}

                Try
                    ITU_SHAPEDBEAM.Open()
                    Select Case typ
                        Case typGain.Wanted
                            ITU_SHAPEDBEAM.AntGainGXT(objFI.FullName, SHAPEDBEAM.Wanted.Wanted, pt, gains, bad)
                        Case typGain.Interferer
                            ITU_SHAPEDBEAM.AntGainGXT(objFI.FullName, SHAPEDBEAM.Wanted.Interferer, pt, gains, bad)
                    End Select

                    For x As Integer = 0 To pt.Count - 1
                        If bad(x) = 0 Then
                            lstResult.Add(gains(x))
                        Else
                            lstResult.Add(Nothing)
                        End If
                    Next
                Catch objException As SHAPEDBEAM.ShapedBeamException
                    ' Only ShapedBeamException is translated here; other exceptions pass up
                    ' unchanged after the Finally has run.
                    Throw New Antenna_SpaceStationException("ITU SHAPEDBEAM could not retrieve gain from GXT file. Please ensure your gain contour is defined properly.")
                Finally
                    ITU_SHAPEDBEAM.Close()
                    If objFI.Exists Then objFI.Delete()
                End Try

            Else
                ' Nothing passed for the token yields the default CancellationToken, which never
                ' signals cancellation.
                lstResult = Interpolate(points, blnCoPolar, typ, Nothing, Nothing)
            End If

            If gainMax IsNot Nothing Then
                For x As Integer = 0 To lstResult.Count - 1
                    If lstResult(x) IsNot Nothing Then lstResult(x) += gainMax
                Next
            End If
            Return lstResult
        End Function

        ''' <summary>
        ''' Works like the other lstGain overload but reports progress and honours cancellation; the
        ''' GXT path queries in chunks of 1000 through RetrieveGIMSGainInChunks.
        ''' </summary>
        Public Function lstGain(gainMax As Single?,
                             points As List(Of PointF),
                             typ As typGain,
                             objProgress As IProgress(Of Coordination.ProgressEventArgs),
                             ct As Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
            Dim lstResult As New List(Of Single?)
            If Data Is Nothing Then
                Throw New Antenna_SpaceStationException("No Gain Data")
            End If

            If blnUseGXTGainLookup Then
                Dim objFI As IO.FileInfo = ConstructGXTFile()

                Try
                    ' Opened here and closed in Finally, so the chunked helper can rely on an open
                    ' session for all its chunks.
                    ITU_SHAPEDBEAM.Open()
                    lstResult = RetrieveGIMSGainInChunks(objFI.FullName, points, typ, objProgress, ct)

                Catch objException As SHAPEDBEAM.ShapedBeamException
                    Throw New Antenna_SpaceStationException("ITU SHAPEDBEAM could not retrieve gain from GXT file. Please ensure your gain contour is defined properly.")
                Finally
                    ITU_SHAPEDBEAM.Close()
                    If objFI.Exists Then objFI.Delete()
                End Try
            Else
                lstResult = Interpolate(points, blnCoPolar, typ, objProgress, ct)
            End If

            If gainMax IsNot Nothing Then
                For x As Integer = 0 To lstResult.Count - 1
                    If lstResult(x) IsNot Nothing Then lstResult(x) += gainMax
                Next
            End If
            Return lstResult
        End Function

        ''' <summary>
        ''' Returns an independent copy: Data is cloned when present and both flags are copied.
        ''' </summary>
        Public Function Clone() As Antenna_SpaceStation.interfaceSpaceStationAntenna Implements Antenna_SpaceStation.interfaceSpaceStationAntenna.Clone
            Dim antClone As New Custom
            With antClone
                If Data IsNot Nothing Then
                    .Data = Data.Clone()
                End If
                .blnUseGXTGainLookup = blnUseGXTGainLookup
                .blnCoPolar = blnCoPolar
            End With
            Return antClone
        End Function

        ''' <summary>
        ''' Shadows hides Object.ToString rather than overriding it, so this label appears through
        ''' the interface or a Custom reference, while calls through an Object reference use the
        ''' base ToString.
        ''' </summary>
        Public Shadows Function ToString() As String Implements Antenna_SpaceStation.interfaceSpaceStationAntenna.ToString
            Return "Custom Beam Data"
        End Function

        ''' <summary>
        ''' Reads Data directly, so Data must not be Nothing.
        ''' </summary>
        Public Function OrbitalPosition() As Single Implements Antenna_SpaceStation.interfaceSpaceStationAntenna.OrbitalPosition
            Return Data.sat_pos
        End Function

        ''' <summary>
        ''' Returns a problem message only when Data is missing.
        ''' </summary>
        Public Function Test() As String Implements Antenna_SpaceStation.interfaceSpaceStationAntenna.Test
            If Data Is Nothing Then
                Return "No contour data"
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Both ICloneable routes end in Clone, so they give the same deep copy.
        ''' </summary>
        Public Function ICloneAble_Clone() As Object
            Return Clone()
        End Function

        Private Function System_Clone() As Object Implements System.ICloneable.Clone
            Return ICloneAble_Clone()
        End Function

        ''' <summary>
        ''' The move is applied to a clone, so this antenna keeps its own position.
        ''' </summary>
        Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.MoveOrbitalPosition
            Dim newAnt As Custom = CType(Clone, Custom)
            newAnt.PerformMoveOrbitalLocation(sngPos)
            Return newAnt
        End Function

        ''' <summary>
        ''' Converts formula beams (CF with an ellipse) and elliptical pattern beams (CB with
        ''' ellipses) into AGGSO objects that carry the satellite position, maxGain and
        ''' polarisation; every other case returns Nothing.
        ''' </summary>
        Public Function ToAGGSO(maxGain As Single) As AGGSO_SpaceStation.interfaceSpaceStationAGGSO Implements interfaceSpaceStationAntenna.ToAGGSO
            If Data IsNot Nothing Then
                Select Case Data.typ

                    Case ITUAPI.GIMS.contourType.CF
                        'Formula defined
                        If Data.ellipse IsNot Nothing Then
                            Return New AGGSO_SpaceStation.Ellipse(Data.sat_pos, Data.ellipse, maxGain, blnCoPolar)
                        End If
                    Case ITUAPI.GIMS.contourType.CB
                        'Elliptical Pattern format
                        If Data.ellipses IsNot Nothing Then
                            Return New AGGSO_SpaceStation.Ellipses(Data.sat_pos, Data.ellipses.ToList, maxGain, blnCoPolar)
                        End If
                End Select
            End If
            Return Nothing
        End Function


#Region "Formula Defined Interpolation"

        ''' <summary>
        ''' Gain of an elliptical formula beam at one radian point. The ellipse is cloned so the
        ''' error adjustments never alter Data. The projection returns off-axis and on-axis angles
        ''' in radians, and these are converted to degrees before being passed as Phi and Phi0 to
        ''' the APL pattern named by the ellipse's pattern code. Returns Nothing when the angle
        ''' calculation fails or yields no angles, or when APL returns no gain.
        ''' </summary>
        Private Function FormulaInterpolation(proj As Hodocentric,
                                              ellipse As ITUAPI.GIMS.Elements.Ellipse,
                                              ptRad As PointF,
                                              blnCoPolar As Boolean,
                                              typGain As typGain) As Single?

            Dim ellNew As ITUAPI.GIMS.Elements.Ellipse = ellipse.Clone
            ' In this mode both error terms are zeroed on the copy before the angles are computed.
            If typGain = typGain.IgnorePointingAndRotationalError Then
                ellNew.pointing_error = 0
                ellNew.rotation_error = 0
            End If

            Dim dblAngleOff As Double? = Nothing
            Dim dblAngleOn As Double? = Nothing
            If proj.EllipseOffAxisHalfPowerBeamwidth(ellNew, ptRad, dblAngleOff, dblAngleOn, typGain) Then
                If dblAngleOff IsNot Nothing AndAlso dblAngleOn IsNot Nothing Then
                    Dim strPattern As String = ITUAPI.APL.GIMStoAPLPatternName(ellNew.pattern_code.Trim)
                    If ITU_APL Is Nothing Then Throw New Antenna_SpaceStationException("ITU APL is not initialized, but it is required to calculate the gain for an elliptical beam")
                    Dim sngGain As Double?

                    dblAngleOff *= 180 / Math.PI 'now convert from radians to degrees
                    Select Case typGain
                        Case typGain.Wanted
                            ' Wanted gain takes the angle moved away by the pointing error and
                            ' interferer gain the angle moved closer: off-axis 0.5 degrees with a
                            ' pointing error of 0.1 becomes 0.6 for Wanted and 0.4 for Interferer.
                            dblAngleOff += Math.Abs(ellNew.pointing_error)
                        Case typGain.Interferer
                            dblAngleOff -= Math.Abs(ellNew.pointing_error)
                    End Select
                    ' Clamped so the interferer shift never gives a negative angle; for example
                    ' 0.05 minus 0.1 becomes 0.
                    If dblAngleOff < 0 Then dblAngleOff = 0

                    dblAngleOn *= 180 / Math.PI


                    Dim ApInput As ITUAPI.APL.sInputData = Nothing
                    ' Beamlet is set only when the ellipse holds a non-zero value.
                    If ellNew.beamlet <> 0 Then ApInput.Beamlet = ellNew.beamlet
                    ApInput.Phi0 = dblAngleOn
                    ApInput.Phi = dblAngleOff

                    sngGain = Nothing
                    ' The co-polar or cross-polar APL pattern is chosen from the blnCoPolar
                    ' argument passed in.
                    If blnCoPolar Then
                        sngGain = ITU_APL.SpacePatternGain_CO(ApInput, strPattern, Nothing)
                    Else
                        sngGain = ITU_APL.SpacePatternGain_X(ApInput, strPattern, Nothing)
                    End If

                    If sngGain IsNot Nothing Then
                        Return CType(sngGain, Single)
                    Else
                        Return Nothing
                    End If
                End If


            End If
            Return Nothing
        End Function
#End Region

#Region "General Interpolation"
        ''' <summary>
        ''' Interpolates a contour beam's gain at projPt in the projected plane. It starts at the
        ''' nearest boresight and finds the nearest contour crossed between it and the point, which
        ''' gives the inner level. It then finds the nearest contour crossed further outward along
        ''' the same line, which gives the outer level, and blends the two by distance. Points on a
        ''' boresight or within Tolerance of a crossing take that gain directly. When nothing lies
        ''' outward, a point already at the minimum contour keeps that gain; otherwise
        ''' GeneralInterpolationMethod2 decides.
        ''' </summary>
        Private Function GeneralInterpolation(geo As Geometry, proj As Hodocentric, objProj As ITUAPI.GIMS.Contour_Data, projPt As PointF, minContour As Single) As Single?
            Const Tolerance As Single = 0.003                                                   'Current, very basic way to handle when we have landed right on the border of the contour, but there has been some rounding error. but we are actually off the border.
            'Identify closest Boresight
            Dim dblDistBore As Double?
            ' dblDistBore is Nothing only when there are no boresights, and that case returns
            ' Nothing below.
            Dim bore As ITUAPI.GIMS.Elements.BoreSite = NearestBoreSight(objProj, projPt, dblDistBore)
            Dim objBefore As DistanceObject
            Dim sngProjectSGain As Single?

            If dblDistBore IsNot Nothing Then
                'see if contour is on boresight
                If dblDistBore.Value < Tolerance Then return bore.gain

                ' A point far outside the beam, on the line from the boresight through projPt,
                ' used as the far end of the outward search.
                Dim ptOffEarth As PointF = EndOfLineOffEarth(proj, bore.pos, projPt)

                ' The boresight is the default inner level; LineToClosestContour replaces it with
                ' any contour crossed between the boresight and the point that lies closer to the
                ' point.
                objBefore = New DistanceObject(dblDistBore, bore)
                LineToClosestContour(geo, objProj, bore.pos, projPt, objBefore)

                'check to see if we are tolerant and close enough to the inner area
                If objBefore.Distance < Tolerance Then 
                    Return objBefore.Gain()
                End If

                'Project Line through points             (Dont go past B) here C is a line being projected from A to destination off the Hodocentric projection screen
                Dim objBefind As DistanceObject = Nothing
                ' objBefind stays Nothing when no contour is crossed between projPt and the far
                ' point.
                LineToClosestContour(geo, objProj, ptOffEarth, projPt, objBefind)

                If objBefind Is Nothing Then
                    ' A gain equal to the minimum contour means the point is outside the outermost
                    ' contour, so that gain is returned without interpolation.
                    If objBefore.Gain() = minContour Then Return objBefore.Gain
                    Return GeneralInterpolationMethod2(geo, proj, objProj, projPt, objBefore)
                Else
                    If objBefind.Distance < Tolerance Then return objBefind.Gain()

                    ' Example: an inner -3 contour 0.02 away and an outer -6 contour 0.06 away
                    ' give (0.06*-3 + 0.02*-6)/0.08 = -3.75.
                    sngProjectSGain = CType(LinearInterpolate(objBefore.Distance, objBefore.Gain, objBefind.Distance, objBefind.Gain), Single)
                End If

            Else
                Return Nothing
            End If

            Return sngProjectSGain
        End Function

#Region "Method 2"
        ''' <summary>
        ''' Fallback used when no contour is crossed outward from projPt. If objBefore is the
        ''' boresight, the search looks past the boresight on the opposite side. When a contour
        ''' there is farther from the boresight than projPt is, the result is interpolated between
        ''' them; otherwise candidates are gathered. Candidates are objBefore plus each contour
        ''' whose nearest vertex can be reached from projPt without crossing another contour. The
        ''' list always holds objBefore, so either the two nearest are blended or the single entry's
        ''' gain is returned.
        ''' </summary>
        Private Function GeneralInterpolationMethod2(geo As Geometry, proj As Hodocentric, objProj As ITUAPI.GIMS.Contour_Data, projPt As PointF, objBefore As DistanceObject) As Single?
            Dim lst As New List(Of DistanceObject)
            Dim ptMinDistBefore As PointF?
            Dim ptMinContour As PointF?

            If TypeOf objBefore.Data Is ITUAPI.GIMS.Elements.BoreSite Then
                Dim bore As ITUAPI.GIMS.Elements.BoreSite = CType(objBefore.Data, ITUAPI.GIMS.Elements.BoreSite)
                ' The arguments are reversed compared with GeneralInterpolation, so the line is
                ' extended beyond the boresight, away from projPt.
                Dim ptOffEarth As PointF = EndOfLineOffEarth(proj, projPt, bore.pos)
                Dim objCurrentBefore As DistanceObject = Nothing
                ' Distances found here are measured to the boresight, not to projPt.
                LineToClosestContour(geo, objProj, ptOffEarth, bore.pos, objCurrentBefore)

                If objCurrentBefore Is Nothing OrElse objCurrentBefore.Distance < objBefore.Distance Then
                    'idealistic, we will use (&/|or) occationally modify objBefore   
                    lst.Add(objBefore)

                    'Cycle through each contour, and find its closest contour out of your objBefore beam site.
                    For Each objCont As ITUAPI.GIMS.Elements.Contour In objProj.cont
                        If objCont.pos IsNot Nothing AndAlso objCont.pos.Count > 0 Then
                            ' The nearest vertex reported here becomes the start of the line
                            ' tested for crossings.
                            Dim dblDist As Double = geo.MinDistanceFromPointToPoints(projPt, objCont.pos.ToList, ptMinContour)
                            ' The contour under test is ignored so that its own edges do not count
                            ' as a crossing.
                            If LineCrossesContour(geo, objProj, ptMinContour.Value, projPt, objCont) = False Then
                                lst.Add(New DistanceObject(dblDist, objCont))
                            End If
                        End If
                    Next
                Else
                    ' The boresight is weighted by the point's distance to it, and the opposite
                    ' contour by its distance from the boresight minus that distance.
                    Return CType(LinearInterpolate(objBefore.Distance, objBefore.Gain, objCurrentBefore.Distance - objBefore.Distance, objCurrentBefore.Gain), Single)
                End If


            Else
                'objBefore is a contour
                objBefore.Distance = geo.MinDistanceFromPointToPoints(projPt, CType(objBefore.Data, ITUAPI.GIMS.Elements.Contour).pos.ToList, Nothing)
                'Likelihood is objBefore may not be closest contour.
                lst.Add(objBefore)

                ' Each other contour with vertices becomes a candidate when the line from its
                ' nearest vertex to projPt crosses no contour but itself.
                For Each objCont As ITUAPI.GIMS.Elements.Contour In objProj.cont
                    If CType(objBefore.Data, ITUAPI.GIMS.Elements.Contour) IsNot objCont AndAlso objCont.pos IsNot Nothing AndAlso objCont.pos.Count > 0 Then
                        Dim dblDist As Double = geo.MinDistanceFromPointToPoints(projPt, objCont.pos.ToList, ptMinDistBefore)
                        If LineCrossesContour(geo, objProj, ptMinDistBefore.Value, projPt, objCont) = False Then
                            lst.Add(New DistanceObject(dblDist, objCont))
                        End If
                    End If
                Next
            End If

            ' Sort uses DistanceObject.CompareTo, so lst(0) and lst(1) are the two nearest
            ' candidates.
            lst.Sort()
            'objects in order

            If lst.Count > 1 Then
                Return CType(LinearInterpolate(lst(0).Distance, lst(0).Gain, lst(1).Distance, lst(1).Gain), Single)
            End If
            Return lst(0).Gain()
        End Function
#End Region


#Region "Computation Tools"
        ''' <summary>
        ''' Linear scan for the boresight nearest projPt in the projected plane; ties keep the first
        ''' one found. Returns Nothing, with distance Nothing, when there are no boresights, and
        ''' requires objProj.bore to be non-null.
        ''' </summary>
        Private Function NearestBoreSight(objProj As ITUAPI.GIMS.Contour_Data, projPt As PointF, ByRef distance As Double?) As ITUAPI.GIMS.Elements.BoreSite
            Dim geo As New Geometry

            distance = Nothing
            Dim bore As ITUAPI.GIMS.Elements.BoreSite = Nothing

            For Each objBore As ITUAPI.GIMS.Elements.BoreSite In objProj.bore
                'use distance to calculate gain with linear weighting.
                Dim dblValue As Double = geo.DistanceBetweenPoints(objBore.pos, projPt)

                If distance Is Nothing OrElse distance > dblValue Then
                    distance = dblValue
                    bore = objBore
                End If
            Next

            If distance IsNot Nothing Then
                Return bore
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Returns the point where the line from borePos through pt, continued past pt, reaches x =
        ''' ±|MaxViewPort.X|, far outside the visible disc. Example: borePos (0,0), pt (0.1,0.05)
        ''' and a limit of 1 give a slope of 0.5 and the point (1,0.5). When the two X values are
        ''' equal the Single slope is infinite or NaN without an exception, but it goes unused
        ''' because the vertical branches return (pt.X, ±limit) instead.
        ''' </summary>
        Private Function EndOfLineOffEarth(proj As Hodocentric, borePos As PointF, pt As PointF) As PointF
            Dim m As Single = (borePos.Y - pt.Y) / (borePos.X - pt.X)
            Dim c As Single = borePos.Y - m * borePos.X
            Dim X As Single = Math.Abs(proj.MaxViewPort.X)  'This gives us something like infinity, with huge limit value relative to our hodocentric projection.

            If pt.X > borePos.X Then
                Return New PointF(X, CType(m * X + c, Single))
            ElseIf pt.X < borePos.X Then
                Return New PointF(-X, CType(m * -X + c, Single))
            ElseIf pt.Y > borePos.Y Then
                Return New PointF(pt.X, X)
            Else
                Return New PointF(pt.X, -X)
            End If
        End Function

        ''' <summary>
        ''' Checks every segment of every contour for a crossing with the segment from lineStart to
        ''' lineEnd, and keeps the crossing that lies nearest lineEnd. It stores that contour, with
        ''' the crossing's distance to lineEnd, in obj. obj is replaced only by a nearer crossing,
        ''' so a pre-filled obj is the distance to beat, and a Nothing obj stays Nothing when
        ''' nothing is crossed.
        ''' </summary>
        Private Sub LineToClosestContour(geo As Geometry, objProj As ITUAPI.GIMS.Contour_Data, lineStart As PointF, lineEnd As PointF, ByRef obj As DistanceObject)
            If objProj IsNot Nothing AndAlso objProj.cont IsNot Nothing Then
                Dim ptIntersect As PointF
                For Each objContour As ITUAPI.GIMS.Elements.Contour In objProj.cont
                    If objContour.pos IsNot Nothing AndAlso objContour.pos.Count > 1 Then
                        For x As Integer = 0 To objContour.pos.Count - 2
                            ' Segments that start at either end of the line are skipped, so a line
                            ' beginning or ending on that vertex does not count it as a crossing.
                            If lineStart <> objContour.pos(x) AndAlso lineEnd <> objContour.pos(x) _
                                AndAlso geo.LinesIntersect(objContour.pos(x), objContour.pos(x + 1), True, lineStart, lineEnd, True, ptIntersect) Then
                                'Intersects.
                                Dim newDistance As Double = geo.DistanceBetweenPoints(ptIntersect, lineEnd)

                                If obj Is Nothing OrElse obj.Distance > newDistance Then
                                    obj = New DistanceObject(newDistance, objContour)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End Sub


        ''' <summary>
        ''' Returns True as soon as the segment crosses any segment of any contour other than
        ''' ignoreContour, with the same vertex skipping as LineToClosestContour.
        ''' </summary>
        Private Function LineCrossesContour(geo As Geometry, objProj As ITUAPI.GIMS.Contour_Data, lineStart As PointF, lineEnd As PointF, ignoreContour As ITUAPI.GIMS.Elements.Contour) As Boolean
            Dim ptIntersect As PointF
            For Each objContour As ITUAPI.GIMS.Elements.Contour In objProj.cont
                If objContour IsNot ignoreContour AndAlso objContour.pos IsNot Nothing AndAlso objContour.pos.Count > 1 Then
                    For x As Integer = 0 To objContour.pos.Count - 2
                        If lineStart <> objContour.pos(x) AndAlso lineEnd <> objContour.pos(x) _
                            AndAlso geo.LinesIntersect(objContour.pos(x), objContour.pos(x + 1), True, lineStart, lineEnd, True, ptIntersect) Then
                            Return True
                        End If
                    Next
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Distance-weighted mean in which each gain is weighted by the other level's distance, so
        ''' the nearer level counts more. Example: distances 1 and 3 with gains -3 and -6 give (3*-3
        ''' + 1*-6)/4 = -3.75.
        ''' </summary>
        Private Function LinearInterpolate(distA As Double, gainA As Double, distB As Double, gainB As Double) As Double
            Return (distB * gainA + distA * gainB) / (distA + distB)
        End Function
#End Region

        ''' <summary>
        ''' Builds a new Contour_Data holding projected copies of the boresights and contours of
        ''' Data, leaving Data untouched. ProjectIgnoreVisibility gives coordinates even to points
        ''' on the far side; visibility is checked only for the query point. Contours that are
        ''' Nothing or have no positions are skipped.
        ''' </summary>
        Private Function ToProjection(proj As Hodocentric) As ITUAPI.GIMS.Contour_Data
            Dim datProj As New ITUAPI.GIMS.Contour_Data

            For Each boresite As ITUAPI.GIMS.Elements.BoreSite In Data.bore
                datProj.AddBore(New ITUAPI.GIMS.Elements.BoreSite(boresite.gain, proj.ProjectIgnoreVisibility(Antenna.GlobalRoutines.PtDegToRad(boresite.pos))))
            Next

            For Each cont As ITUAPI.GIMS.Elements.Contour In Data.cont
                If cont Is Nothing OrElse cont.pos Is Nothing Then Continue For

                Dim lstPts As New List(Of PointF)
                For Each pt As PointF In cont.pos
                    lstPts.Add(proj.ProjectIgnoreVisibility(Antenna.GlobalRoutines.PtDegToRad(pt)))
                Next
                Dim objNew As New ITUAPI.GIMS.Elements.Contour
                objNew.gain = cont.gain
                objNew.pos = lstPts.ToArray
                datProj.AddContour(objNew)
            Next
            Return datProj
        End Function
#End Region

#Region "Move Orbital Location Function"
        ''' <summary>
        ''' Shifts every longitude of the beam in place by the difference between the current
        ''' sat_pos and degSatPos. sat_pos must be updated last, because MovePoint reads the old
        ''' value for each point. CB beams throw, and CF beams need a non-null ellipse.
        ''' </summary>
        Private Sub PerformMoveOrbitalLocation(degSatPos As Single)
            Select Case Data.typ
                Case ITUAPI.GIMS.contourType.CF
                    Data.ellipse.centre = MovePoint(Data.sat_pos, degSatPos, Data.ellipse.centre)

                Case ITUAPI.GIMS.contourType.CO
                    If Data.bore IsNot Nothing AndAlso Data.bore.Count > 0 Then
                        For Each objBore As ITUAPI.GIMS.Elements.BoreSite In Data.bore
                            objBore.pos = MovePoint(Data.sat_pos, degSatPos, objBore.pos)
                        Next
                    End If
                    If Data.cont IsNot Nothing AndAlso Data.cont.Count > 0 Then
                        For Each objCont As ITUAPI.GIMS.Elements.Contour In Data.cont
                            For i As Integer = 0 To objCont.pos.Count - 1
                                objCont.pos(i) = MovePoint(Data.sat_pos, degSatPos, objCont.pos(i))
                            Next
                        Next
                    End If

                Case ITUAPI.GIMS.contourType.CA
                    If Data.ellipses IsNot Nothing AndAlso Data.ellipses.Count > 0 Then
                        For Each objEll As ITUAPI.GIMS.Elements.Ellipse In Data.ellipses
                            objEll.centre = MovePoint(Data.sat_pos, degSatPos, objEll.centre)
                        Next
                    End If

                Case ITUAPI.GIMS.contourType.CB
                    Throw New Antenna_SpaceStationException("Cannot interpolate this type of beam.")
            End Select

            Data.sat_pos = degSatPos
        End Sub


        ''' <summary>
        ''' Moves a point by the change in satellite longitude and then passes it to CorrectPoint.
        ''' Example: old 10, new 15 and X 20 give X 25 before correction.
        ''' </summary>
        Private Function MovePoint(oldSatPos As Single, newSatPos As Single, pt As PointF) As PointF
            pt.X -= oldSatPos
            pt.X += newSatPos
            Return Antenna.GlobalRoutines.CorrectPoint(pt)
        End Function
#End Region

#Region "Helper Class"

        ''' <summary>
        ''' Pairs a distance with a boresight or a contour, so candidates can be sorted by distance
        ''' and then read back as a gain.
        ''' </summary>
        Private Class DistanceObject
            Implements IComparable(Of DistanceObject)

            Public Distance As Double
            Public Data As Object

            Public Sub New(dblDist As Double, objContour As ITUAPI.GIMS.Elements.Contour)
                Distance = dblDist
                Data = objContour
            End Sub
            Public Sub New(dblDist As Double, objBore As ITUAPI.GIMS.Elements.BoreSite)
                Distance = dblDist
                Data = objBore
            End Sub
            ''' <summary>
            ''' Gain of whichever element is held; any other content throws.
            ''' </summary>
            Public Function Gain() As Single
                If TypeOf Data Is ITUAPI.GIMS.Elements.BoreSite Then
                    Return CType(Data, ITUAPI.GIMS.Elements.BoreSite).gain

                ElseIf TypeOf Data Is ITUAPI.GIMS.Elements.Contour Then
                    Return CType(Data, ITUAPI.GIMS.Elements.Contour).gain
                Else
                    Throw New Antenna_SpaceStationException("Invalid format for data")
                End If
            End Function
            ''' <summary>
            ''' Orders by ascending distance for List.Sort.
            ''' </summary>
            Public Function CompareTo(other As DistanceObject) As Integer Implements IComparable(Of DistanceObject).CompareTo
                Return Distance.CompareTo(other.Distance)
            End Function
        End Class

#End Region

    End Class

End Namespace
