' Supplies space-station service areas behind interfaceSpaceStationSA in two forms. GIMS
' identifies an area by notice, beam, direction and header in an ITU GIMS database. On first use
' it downloads the area through the shared ITU_GIMS object into a Custom, caches that in saData,
' and forwards country, grid and point queries to it. RetrieveListFromGIMS creates one GIMS per
' numbered service area of a beam. Simple defines the area only by an orbital longitude: it treats
' whatever a Hodocentric at that longitude can see as inside, and uses ITU_IDWM for countries.
' Both classes sort by service-area number through CompareTo.
Imports ITUAPI
Imports ZendaDor.Coordination
Imports ZendaDor.Antenna.GlobalRoutines


Namespace ServiceArea_SpaceStation
    <Serializable()>
    Public Class GIMS
        Implements interfaceSpaceStationSA

        ''' <summary>
        ''' Connection settings for the GIMS database; the constructor stores a clone of the one it
        ''' is given.
        ''' </summary>
        Public GIMSDB As New ITUAPI.GIMS.GIMSDB

        Public NoticeID As Integer
        Public SatelliteNetworkName As String
        Public Admin As String
        Public Beam As String
        Public Direction As ITUAPI.SHAPEDBEAM.Direction
        Public NotificationReason As String
        Public Header As ITUAPI.GIMS.ServiceAreaHeader

        ''' <summary>
        ''' Downloaded service area, filled lazily by RetrieveSAData or by a successful Test. It is
        ''' not serialized, so a deserialized object downloads again.
        ''' </summary>
        <NonSerialized()> Private saData As Custom = Nothing
        ''' <summary>
        ''' Test's result and whether it has been computed. cachedTest is set even after a failure,
        ''' so a failed Test keeps returning the same message without retrying.
        ''' </summary>
        <NonSerialized()> Private strTest As String
        <NonSerialized()> Private cachedTest As Boolean = False

        Public Sub New()

        End Sub

        Public Sub New(_gimsDB As ITUAPI.GIMS.GIMSDB,
                        _noticeID As Integer, _networkName As String,
                        _admin As String, _beam As String, _direction As SHAPEDBEAM.Direction,
                        _ntfrsn As String,
                        _header As ITUAPI.GIMS.ServiceAreaHeader, _blnCoPolar As Boolean)


            blnCoPolar = _blnCoPolar
            GIMSDB = _gimsDB.Clone

            NoticeID = _noticeID
            SatelliteNetworkName = _networkName
            Admin = _admin
            Beam = _beam
            Direction = _direction
            NotificationReason = _ntfrsn
            Header = _header

        End Sub

        ''' <summary>
        ''' Without a cache, opens GIMSDB against ITU_GIMS, fetches co-polar service-area data for
        ''' the stored header in the stored direction, and wraps it in a new Custom carrying this
        ''' object's polarisation flag. A GIMSException becomes strError with Nothing returned;
        ''' other exceptions propagate. ITU_GIMS is closed in Finally either way. With a cache, a
        ''' clone is returned instead of the cached object.
        ''' </summary>
        Public Function ToCustom(Optional ByRef strError As String = "") As Custom
            'Check that GIMS is loaded correctly
            If saData Is Nothing Then
                If ITU_GIMS Is Nothing Then
                    strError = "Link to the ITU GIMS software is missing, or not functioning correctly."
                    Return Nothing
                End If

                Try
                    'Open database
                    GIMSDB.Open(ITU_GIMS)

                    Select Case Direction
                        Case SHAPEDBEAM.Direction.Uplink
                            'Retrieve the data from GIMS
                            Dim _data = ITU_GIMS.RetrieveSAData(NoticeID, Beam, ITUAPI.GIMS.Direction.Uplink, ITUAPI.GIMS.Polarisation.Co, Header)

                            Return New Custom(_data) With {.blnCoPolar = blnCoPolar}

                        Case SHAPEDBEAM.Direction.Downlink

                            'Retrieve the data from GIMS
                            Dim _data = ITU_GIMS.RetrieveSAData(NoticeID, Beam, ITUAPI.GIMS.Direction.Downlink, ITUAPI.GIMS.Polarisation.Co, Header)

                            Return New Custom(_data) With {.blnCoPolar = blnCoPolar}

                    End Select
                Catch ex As ITUAPI.GIMS.GIMSException
                    strError = ex.Message
                    Return Nothing
                Finally
                    ITU_GIMS.Close()
                End Try
            Else
                Return CType(saData.Clone, Custom)
            End If

            ' Reached only when Direction is neither Uplink nor Downlink.
            Return Nothing
        End Function

        ''' <summary>
        ''' Opens the database, fetches the co-polar diagram list for the beam, and builds one GIMS
        ''' per service area whose Number parses as an integer. Areas with non-numeric numbers are
        ''' left out. ITU_GIMS is closed in Finally, and errors are rethrown.
        ''' </summary>
        Public Shared Function RetrieveListFromGIMS(_gimsDB As ITUAPI.GIMS.GIMSDB,
                                                    _noticeID As Integer, _networkName As String,
                                                    _admin As String, _beam As String, _direction As SHAPEDBEAM.Direction,
                                                    _ntfrsn As String, _blnCoPolar As Boolean) As List(Of GIMS)

            Dim theList As New List(Of GIMS)


            'make sure just never getting list more than once...
            Dim gimsDiagram As ITUAPI.GIMS.Diagrams

            'Open database
            _gimsDB.Open(ITU_GIMS)
            Try
                'Retrieve the diagrams from GIMS - Get the  dates for the diagrams
                Dim GimsDirection As ITUAPI.GIMS.Direction
                ' Any direction other than Uplink is queried as Downlink.
                If _direction = SHAPEDBEAM.Direction.Uplink Then
                    GimsDirection = ITUAPI.GIMS.Direction.Uplink
                Else
                    GimsDirection = ITUAPI.GIMS.Direction.Downlink
                End If

                gimsDiagram = ITU_GIMS.RetrieveDiagrams(_noticeID, _beam, GimsDirection, ITUAPI.GIMS.Polarisation.Co)

                If gimsDiagram.ServiceAreas.Count > 0 Then
                    'Create a new item in the list for each service area in the GIMS database
                    For Each sa In gimsDiagram.ServiceAreas
                        Dim itm As Integer
                        ' Numbers are rewritten in plain integer form before the header is stored,
                        ' so "03" becomes "3".
                        If Integer.TryParse(sa.Number, itm) Then
                            sa.Number = itm.ToString
                            theList.Add(New GIMS(_gimsDB, _noticeID, _networkName,
                                                 _admin, _beam, _direction,
                                                 _ntfrsn, sa, _blnCoPolar))
                        End If


                    Next
                End If
                gimsDiagram = Nothing
            Catch ex As Exception
                Throw
            Finally
                ITU_GIMS.Close()
            End Try

            Return theList
        End Function

        ''' <summary>
        ''' Compares the identifying fields in order and returns False at the first mismatch. The
        ''' cached data and test result play no part.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is GIMS Then
                Dim aGIMS As GIMS = CType(obj, GIMS)

                If blnCoPolar <> aGIMS.blnCoPolar Then
                    Return False
                ElseIf Not GIMSDB.Equals(aGIMS.GIMSDB) Then
                    Return False
                ElseIf Not NoticeID.Equals(aGIMS.NoticeID) Then
                    Return False
                ElseIf Not SatelliteNetworkName.Equals(aGIMS.SatelliteNetworkName) Then
                    Return False
                ElseIf Not Admin.Equals(aGIMS.Admin) Then
                    Return False
                ElseIf Not Beam.Equals(aGIMS.Beam) Then
                    Return False
                ElseIf Not Direction.Equals(aGIMS.Direction) Then
                    Return False
                ElseIf Not NotificationReason.Equals(aGIMS.NotificationReason) Then
                    Return False
                ElseIf Not Header.Equals(aGIMS.Header) Then
                    Return False
                End If

                Return True
            Else
                Return MyBase.Equals(obj)
            End If
        End Function


        Public Property blnCoPolar As Boolean Implements interfaceSpaceStationSA.blnCoPolar

        ''' <summary>
        ''' The constructor clones GIMSDB again. The cached data and test result are not carried
        ''' over, so the copy downloads on first use.
        ''' </summary>
        Public Function Clone() As interfaceSpaceStationSA Implements interfaceSpaceStationSA.Clone
            Return New GIMS(GIMSDB, NoticeID, SatelliteNetworkName, Admin, Beam, Direction, NotificationReason, Header, blnCoPolar)
        End Function

        ''' <summary>
        ''' Each query first calls RetrieveSAData, which downloads only when nothing is cached. It
        ''' throws only if the area still could not be obtained.
        ''' </summary>
        Public Function CountriesInside() As System.Collections.Generic.List(Of String) Implements interfaceSpaceStationSA.CountriesInside
            'Check if SA data held then retrieve it
            RetrieveSAData()
            If saData Is Nothing Then Throw New ServiceArea_SpaceStationException("No service area data found")
            Return saData.CountriesInside
        End Function

        Public Function Grid(ByVal resolution As GridResolution, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal blnIncludeBorder As Boolean, ByVal ct As System.Threading.CancellationToken) As List(Of System.Drawing.PointF) Implements interfaceSpaceStationSA.Grid
            'Check if SA data held then retrieve it
            RetrieveSAData()
            If saData Is Nothing Then Throw New ServiceArea_SpaceStationException("No service area data found")
            Return saData.Grid(resolution, objProgress, blnIncludeBorder, ct)
        End Function

        Public Function InsideSA(ByVal location As System.Drawing.PointF) As Boolean? Implements interfaceSpaceStationSA.InsideSA
            'Check if SA data held then retrieve it
            RetrieveSAData()
            If saData Is Nothing Then Throw New ServiceArea_SpaceStationException("No service area data found")

            Return saData.InsideSA(location)
        End Function

        Public Function lstInsideSA(ByVal points As System.Collections.Generic.List(Of System.Drawing.PointF), ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As System.Collections.Generic.List(Of System.Drawing.PointF) Implements interfaceSpaceStationSA.lstInsideSA
            'Check if SA data held then retrieve it
            RetrieveSAData()
            If saData Is Nothing Then Throw New ServiceArea_SpaceStationException("No service area data found")

            Return saData.lstInsideSA(points, objProgress, ct)
        End Function

        ''' <summary>
        ''' Goes through ToCustom, so without a cache each call queries GIMS again. An empty
        ''' strError is taken as success, and any reported error yields Nothing.
        ''' </summary>
        Public Function MoveOrbitalPosition(ByVal sngPos As Single) As interfaceSpaceStationSA Implements interfaceSpaceStationSA.MoveOrbitalPosition
            Dim strError As String = ""
            Dim _SA As Custom = ToCustom(strError)

            If strError = "" Then
                Return (CType(_SA.Clone, Custom)).MoveOrbitalPosition(sngPos)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns 0 rather than throwing when no service area could be retrieved.
        ''' </summary>
        Public Function OrbitalPosition() As Single Implements interfaceSpaceStationSA.OrbitalPosition
            'Check if SA data held then retrieve it
            RetrieveSAData()
            If saData Is Nothing Then
                Return 0
            Else
                Return saData.OrbitalPosition
            End If
        End Function

        ''' <summary>
        ''' Checks that IDWM and then GIMS are available, then attempts a download. A successful
        ''' download is kept in saData, so later queries reuse it instead of querying GIMS again.
        ''' </summary>
        Public Function Test() As String Implements interfaceSpaceStationSA.Test
            Dim strError As String

            If Not cachedTest Then
                If ITU_IDWM Is Nothing Then
                    strTest = "ITU IDWM software not installed, or not working correctly."
                ElseIf ITU_GIMS Is Nothing Then
                    strTest = "ITU GIMS software not installed, or not working correctly."
                Else
                    strError = ""

                    Dim _data = Me.ToCustom(strError)

                    If _data Is Nothing Then
                        strTest = strError
                    Else
                        'Successful download so save
                        saData = _data
                        strTest = ""
                    End If

                End If

                'cached result for test
                cachedTest = True
            End If

            Return strTest
        End Function

        Public Overrides Function ToString() As String Implements interfaceSpaceStationSA.ToString
            Return "GIMS Service Area Data"
        End Function

        ''' <summary>
        ''' Name and number come from the stored header, and are Nothing when no header was given.
        ''' </summary>
        Public Function SAName() As String Implements interfaceSpaceStationSA.SAName
            If Header Is Nothing Then
                Return Nothing
            Else
                Return Header.Name
            End If
        End Function

        Public Function SANumber() As String Implements interfaceSpaceStationSA.SANumber
            If Header Is Nothing Then
                Return Nothing
            Else
                Return Header.Number
            End If
        End Function

        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

        ''' <summary>
        ''' Numeric service-area numbers compare as integers, so "2" sorts before "10", which a
        ''' string comparison would reverse. A numeric number counts as greater than a non-numeric
        ''' one, so non-numeric areas sort first. Two non-numeric numbers compare as equal.
        ''' </summary>
        Public Function CompareTo(other As interfaceSpaceStationSA) As Integer Implements IComparable(Of interfaceSpaceStationSA).CompareTo
            Dim thisNumber As Integer = 0
            Dim otherNumber As Integer = 0

            'Convert this S/A number into an integer
            If Integer.TryParse(SANumber(), thisNumber) Then
                'convert other S/A into integer 
                If Integer.TryParse(other.SANumber(), otherNumber) Then
                    'Got both integers -  just compare them
                    Return thisNumber.CompareTo(otherNumber)
                Else
                    'This can be converted but other list item cannot
                    Return 1

                End If
            Else
                'This cannot be converted into an integer so see if other list item can
                If Integer.TryParse(other.SANumber(), otherNumber) Then
                    Return -1
                Else
                    'Neither can be converted into an integer
                    Return 0

                End If
            End If

        End Function

        ''' <summary>
        ''' Retries ToCustom on every call while nothing is cached. The error message is discarded,
        ''' so callers detect failure only by saData still being Nothing.
        ''' </summary>
        Private Sub RetrieveSAData()
            If saData Is Nothing Then
                Me.saData = Me.ToCustom
            End If
        End Sub


    End Class


    ''' <summary>
    ''' Simple service area data class
    ''' </summary>
    <Serializable()>
    Public Class Simple
        Implements interfaceSpaceStationSA

        ''' <summary>
        ''' Orbital longitude in degrees; every geometric use converts it with DegToRad.
        ''' </summary>
        Public OrbitalLocation As Single
        Public Name As String
        Public Number As String

        ''' <summary>
        ''' Built once by ToCustom and never rebuilt, so later changes to OrbitalLocation or
        ''' different names passed in are not reflected.
        ''' </summary>
        <NonSerialized()> Private cachedCustom As Custom = Nothing

        Public Sub New()
        End Sub

        Public Sub New(_OrbitalLocation As Single, SAName As String, SANumber As String, Optional _blnCoPolar As Boolean = True)
            blnCoPolar = _blnCoPolar

            OrbitalLocation = _OrbitalLocation
            Name = SAName
            Number = SANumber
        End Sub

        ''' <summary>
        ''' Builds the service area as one non-discrete region whose outline is the contour
        ''' Hodocentric.ElevationContour(0, 300) returns for this orbital longitude, converted from
        ''' radians to degrees. Only the first call's SAName and SANumber are used; later calls
        ''' return the cached object.
        ''' </summary>
        Public Function ToCustom(ByVal SAName As String, ByVal SANumber As String, Optional ByRef strError As String = "") As Custom
            If cachedCustom Is Nothing Then

                Dim _custom As New Custom

                _custom.blnCoPolar = blnCoPolar

                'Initialise the new instance of custom
                _custom.Data = New ITUAPI.GIMS.ServiceArea_Data

                With _custom.Data
                    .sat_pos = OrbitalLocation
                    .Name = SAName
                    .Number = SANumber

                    'Create a new service area using Hodocentric and create custom format
                    Dim SA As New ITUAPI.GIMS.Elements.ServiceArea_Region
                    SA.Name = "SA"
                    SA.Discrete = False

                    Dim _hodo As New Hodocentric(DegToRad(OrbitalLocation))
                    Dim ptsRad As List(Of PointF) = _hodo.ElevationContour(0, 300)
                    Dim ptsDeg As New List(Of PointF)

                    'Convert the radians to degrees

                    For Each pt In ptsRad
                        ptsDeg.Add(PtRadToDeg(pt))
                    Next

                    'Now transfer the points into a new service area then add this back into gimdbsa
                    SA.pos = ptsDeg.ToArray
                    ReDim .regions(0)
                    .regions(0) = SA

                End With

                cachedCustom = _custom
            End If
            Return cachedCustom
        End Function

        ''' <summary>
        ''' All four stored fields must match; the cached Custom is ignored.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is Simple Then
                Dim aSimple As Simple = CType(obj, Simple)


                If blnCoPolar <> aSimple.blnCoPolar Then
                    Return False
                End If

                If OrbitalLocation <> aSimple.OrbitalLocation Then
                    Return False
                End If

                If Not Name = aSimple.Name Then
                    Return False
                End If

                If Not Number = aSimple.Number Then
                    Return False
                End If

                Return True
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationSA.blnCoPolar

        Public Function Clone() As interfaceSpaceStationSA Implements interfaceSpaceStationSA.Clone
            Return New Simple(OrbitalLocation, Name, Number, blnCoPolar)
        End Function

        ''' <summary>
        ''' Requires IDWM and raises an exception without it. The lock is released in Finally even
        ''' when the visibility query fails.
        ''' </summary>
        Public Function CountriesInside() As System.Collections.Generic.List(Of String) Implements interfaceSpaceStationSA.CountriesInside
            If ITU_IDWM Is Nothing Then Throw New ServiceArea_SpaceStationException("Unable to determine the countries inside a simple service area contour, as this requires IDWM.")
            Try
                'Lock the databases
                ITU_IDWM.Lock()
                Return ITU_IDWM.SpaceCountriesVisible(DegToRad(OrbitalLocation), 0)
            Finally
                ITU_IDWM.UnLock()
            End Try
        End Function

        ''' <summary>
        ''' Latitude runs from -90 to 90 in steps of 180/gridIncr degrees. Longitude offsets run
        ''' from -90 to 90 around the orbital longitude, with the step widened by 1/cos(lat) so grid
        ''' points thin out toward the poles. Medium gives a 9° latitude step and an 18° longitude
        ''' step at 60° latitude. Only points the Hodocentric can see are kept.
        ''' </summary>
        Public Function Grid(ByVal resolution As GridResolution, ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal blnIncludeBorder As Boolean, ByVal ct As System.Threading.CancellationToken) As List(Of System.Drawing.PointF) Implements interfaceSpaceStationSA.Grid
            Dim _hodo As New Hodocentric(DegToRad(OrbitalLocation))
            Dim lstGrid As New List(Of PointF)

            'Create a new grid based on the resolution
            Dim gridIncr As Integer
            Select Case resolution
                Case GridResolution.VeryHigh
                    gridIncr = 100
                Case GridResolution.High
                    gridIncr = 50
                Case GridResolution.Medium
                    gridIncr = 20
                Case GridResolution.Low
                    gridIncr = 12
            End Select
            ' Medium gives 180 / (180/20) = 20 rows for the progress percentage.
            Dim totalProgress As Integer = 180 / CSng(180 / gridIncr)

            Dim i As Integer = 0

            'Step through points in the Locus
            For lat As Single = -90 To 90 Step 180 / gridIncr


                If Not objProgress Is Nothing Then objProgress.Report(New ProgressEventArgs(CInt(((100 * i) / totalProgress)), ""))
                i += 1

                ' Near ±90° latitude the cosine is almost zero, so the step becomes huge and only
                ' the first offset, -90, is visited.
                For lng As Single = -90 To 90 Step CSng(180 / gridIncr) / Math.Cos(DegToRad(lat))

                    ' The offset is added to the orbital longitude and passed through
                    ' CorrectLongitude before the point is tested.
                    Dim corrLng As Single = CorrectLongitude(lng + OrbitalLocation)
                    Dim pt As New System.Drawing.PointF(corrLng, lat)

                    If _hodo.IsVisible(PtDegToRad(pt)) Then lstGrid.Add(pt)
                Next

                ct.ThrowIfCancellationRequested()
            Next
            'Return the grid
            Return lstGrid
        End Function

        ''' <summary>
        ''' A pure visibility test, so the nullable result always carries a value.
        ''' </summary>
        Public Function InsideSA(ByVal location As System.Drawing.PointF) As Boolean? Implements interfaceSpaceStationSA.InsideSA
            'This is nasty. point in circles usually arent based on difference between points
            Dim _hodo As New Hodocentric(DegToRad(OrbitalLocation))
            Return _hodo.IsVisible(PtDegToRad(location))
        End Function

        ''' <summary>
        ''' Keeps the visible input points in their original order. Progress is reported about every
        ''' 1% of the list: 1000 points give an interval of 10, and fewer than 150 points report on
        ''' every point.
        ''' </summary>
        Public Function lstInsideSA(ByVal points As System.Collections.Generic.List(Of System.Drawing.PointF), ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As System.Threading.CancellationToken) As System.Collections.Generic.List(Of System.Drawing.PointF) Implements interfaceSpaceStationSA.lstInsideSA
            Dim _lst As New List(Of PointF)
            Dim _hodo As New Hodocentric(DegToRad(OrbitalLocation))

            Dim totalProgress As Integer = points.Count
            Dim reportInterval As Integer = CInt(totalProgress / 100)
            If reportInterval < 1 Then reportInterval = 1


            For index As Integer = 0 To points.Count - 1
                If Not objProgress Is Nothing AndAlso index Mod reportInterval = 0 Then _
                    objProgress.Report(New ProgressEventArgs(CInt(((100 * index) / totalProgress)), ""))

                If _hodo.IsVisible(PtDegToRad(points.Item(index))) Then _lst.Add(points.Item(index))

                ct.ThrowIfCancellationRequested()
            Next

            Return _lst
        End Function

        ''' <summary>
        ''' Always returns a new Simple, even when the position is unchanged, so callers never
        ''' receive this instance. The copy has no cached Custom.
        ''' </summary>
        Public Function MoveOrbitalPosition(ByVal sngPos As Single) As interfaceSpaceStationSA Implements interfaceSpaceStationSA.MoveOrbitalPosition
            If sngPos = OrbitalLocation Then
                'return a copy of itself
                Return Me.Clone

            Else
                'Clone an instance of itself and change the orbital location
                Dim _clone As Simple = CType(Me.Clone, Simple)
                _clone.OrbitalLocation = sngPos

                Return _clone

            End If
        End Function

        Public Function OrbitalPosition() As Single Implements interfaceSpaceStationSA.OrbitalPosition
            Return OrbitalLocation
        End Function

        ''' <summary>
        ''' Has no external dependency to check, so it always succeeds.
        ''' </summary>
        Public Function Test() As String Implements interfaceSpaceStationSA.Test
            Return ""
        End Function

        Public Overrides Function ToString() As String Implements interfaceSpaceStationSA.ToString
            Return "Simple Service Area Data"
        End Function

        Public Function SAName() As String Implements interfaceSpaceStationSA.SAName
            Return Name
        End Function

        Public Function SANumber() As String Implements interfaceSpaceStationSA.SANumber
            Return Number
        End Function

        Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone

        End Function

        ''' <summary>
        ''' Uses the same ordering as GIMS.CompareTo, so both kinds of area sort together by integer
        ''' number, with non-numeric numbers first.
        ''' </summary>
        Public Function CompareTo(other As interfaceSpaceStationSA) As Integer Implements IComparable(Of interfaceSpaceStationSA).CompareTo
            Dim thisNumber As Integer = 0
            Dim otherNumber As Integer = 0

            'Convert this S/A number into an integer
            If Integer.TryParse(SANumber(), thisNumber) Then
                'convert other S/A into integer 
                If Integer.TryParse(other.SANumber(), otherNumber) Then
                    'Got both integers -  just compare them
                    Return thisNumber.CompareTo(otherNumber)
                Else
                    'This can be converted but other list item cannot
                    Return 1

                End If
            Else
                'This cannot be converted into an integer so see if other list item can
                If Integer.TryParse(other.SANumber(), otherNumber) Then
                    Return -1
                Else
                    'Neither can be converted into an integer
                    Return 0

                End If
            End If

        End Function
    End Class

    ''' <summary>
    ''' Raised when a service area cannot be obtained or evaluated. The serialization constructor
    ''' lets it be rebuilt after crossing a serialization boundary.
    ''' </summary>
    <System.Serializable()>
    Public Class ServiceArea_SpaceStationException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                            ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
