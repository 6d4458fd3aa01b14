' Four interchangeable sources of AG/GSO gain data for a geostationary space station implement
' interfaceSpaceStationAGGSO, and a small exception type is added for their failures. GIMS fetches
' its data through Main.ITU_GIMS by database, notice ID, beam and direction; Simple holds one
' orbital location and a flat gain; Ellipse and Ellipses build gain data from one or several
' ellipse elements and a maximum gain. Each source can be turned into a Custom object whose
' GSO_Data answers gain queries, and GIMS routes every query through that conversion. Simple,
' Ellipse and Ellipses answer obscured-zone questions directly from GSO_Data using only the
' orbital location. Fields marked NonSerialized hold results of Test and Custom builds, so a
' deserialized object starts with empty caches.
Imports ITUAPI.GIMS
Imports ITUAPI.APL


Namespace AGGSO_SpaceStation
    ''' <summary>
    ''' Identifies a GIMS data set by database, notice and beam, and builds a fresh Custom from
    ''' Main.ITU_GIMS inside ToCustom; every other query member depends on that link being present.
    ''' </summary>
    <Serializable>
    Public Class GIMS
        Implements interfaceSpaceStationAGGSO
        ''' <summary>
        ''' Describes which database to open in ToCustom; the constructor and Clone each store a
        ''' clone rather than the caller's instance.
        ''' </summary>
        Public GIMSDB As New ITUAPI.GIMS.GIMSDB
        Public NoticeID As Integer
        Public SatelliteNetworkName As String
        Public Admin As String
        Public Beam As String
        ''' <summary>
        ''' Chooses the uplink or downlink request in ToCustom; a value matching neither case leaves
        ''' the Custom's Data unset.
        ''' </summary>
        Public Direction As ITUAPI.SHAPEDBEAM.Direction
        Public NotificationReason As String
        ''' <summary>
        ''' Copied onto each Custom that ToCustom builds.
        ''' </summary>
        Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationAGGSO.blnCoPolar

        ''' <summary>
        ''' Used by Clone, which fills every field itself afterwards.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(_gimsDB As ITUAPI.GIMS.GIMSDB, _noticeID As Integer, _networkName As String, _admin As String, _beam As String, _direction As ITUAPI.SHAPEDBEAM.Direction, _ntfrsn As String, Optional _blnCoPolar As Boolean = True)
            GIMSDB = _gimsDB.Clone
            NoticeID = _noticeID
            SatelliteNetworkName = _networkName
            Admin = _admin
            Beam = _beam
            Direction = _direction
            NotificationReason = _ntfrsn
            blnCoPolar = _blnCoPolar
        End Sub

        ''' <summary>
        ''' Two GIMS objects are equal only when all eight fields match; any other object, Nothing
        ''' included, falls back to Object.Equals, which compares references and so returns False
        ''' here.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is GIMS Then
                Dim t As GIMS = CType(obj, GIMS)
                If blnCoPolar <> t.blnCoPolar Then Return False
                ' The result depends on how ITUAPI's GIMSDB defines Equals.
                If GIMSDB.Equals(t.GIMSDB) = False Then Return False
                If NoticeID <> t.NoticeID Then Return False
                If SatelliteNetworkName <> t.SatelliteNetworkName Then Return False
                If Admin <> t.Admin Then Return False
                If Beam <> t.Beam Then Return False
                If Direction <> t.Direction Then Return False
                If NotificationReason <> t.NotificationReason Then Return False

                Return True
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        ''' <summary>
        ''' Builds a Custom through ToCustom and turns a failure into an
        ''' AGGSO_SpaceStationException, so callers get an exception rather than Nothing.
        ''' </summary>
        Public Function GainGSO(longitude As Single) As Single? Implements interfaceSpaceStationAGGSO.GainGSO
            Dim strError As String = ""
            Dim objCustom As Custom = ToCustom(strError)
            ' The first message is ToCustom's own error text; the generic one covers a Nothing
            ' result that came back without any error text.
            If strError <> "" OrElse objCustom Is Nothing Then
                If strError <> "" Then
                    Throw New AGGSO_SpaceStationException(strError)
                Else
                    Throw New AGGSO_SpaceStationException("No AG/GSO data found.")
                End If
            End If

            Return objCustom.GainGSO(longitude)
        End Function
        ''' <summary>
        ''' Same guard as GainGSO, then hands the whole list, progress reporter and token to the
        ''' Custom, which controls reporting and cancellation.
        ''' </summary>
        Public Function lstGainGSO(points As List(Of Single), objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAGGSO.lstGainGSO
            Dim strError As String = ""
            Dim objCustom As Custom = ToCustom(strError)
            If strError <> "" OrElse objCustom Is Nothing Then
                If strError <> "" Then
                    Throw New AGGSO_SpaceStationException(strError)
                Else
                    Throw New AGGSO_SpaceStationException("No AG/GSO data found.")
                End If
            End If

            Return objCustom.lstGainGSO(points, objProgress, ct)
        End Function
        Public Function ObscuredZone() As PointF? Implements interfaceSpaceStationAGGSO.ObscuredZone
            Dim strError As String = ""
            Dim objCustom As Custom = ToCustom(strError)
            If strError <> "" OrElse objCustom Is Nothing Then
                If strError <> "" Then
                    Throw New AGGSO_SpaceStationException(strError)
                Else
                    Throw New AGGSO_SpaceStationException("No AG/GSO data found.")
                End If
            End If
            Return objCustom.ObscuredZone
        End Function
        Public Function InObscuredZone(lng As Single) As Boolean Implements interfaceSpaceStationAGGSO.InObscuredZone
            Dim strError As String = ""
            Dim objCustom As Custom = ToCustom(strError)
            If strError <> "" OrElse objCustom Is Nothing Then
                If strError <> "" Then
                    Throw New AGGSO_SpaceStationException(strError)
                Else
                    Throw New AGGSO_SpaceStationException("No AG/GSO data found.")
                End If
            End If
            Return objCustom.InObscuredZone(lng)
        End Function
        ''' <summary>
        ''' Copies every public field and clones the database descriptor; the NonSerialized caches
        ''' are not copied, so the clone runs its own Test from scratch.
        ''' </summary>
        Public Function Clone() As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.Clone
            Dim gim As New GIMS
            gim.GIMSDB = GIMSDB.Clone
            gim.NoticeID = NoticeID
            gim.SatelliteNetworkName = SatelliteNetworkName
            gim.Admin = Admin
            gim.Beam = Beam
            gim.Direction = Direction
            gim.NotificationReason = NotificationReason
            gim.blnCoPolar = blnCoPolar
            Return gim
        End Function
        Public Overrides Function ToString() As String Implements interfaceSpaceStationAGGSO.ToString
            Return "GIMS AG/GSO Data"
        End Function
        ''' <summary>
        ''' Cached text from Test: empty on success, otherwise a message for the user.
        ''' </summary>
        <NonSerialized>
        Private strTest As String = Nothing
        <NonSerialized>
        Private cachedTest As Boolean = False
        <NonSerialized>
        Private cachedCustom As Custom = Nothing
        ''' <summary>
        ''' Runs at most once per instance: the first call tries a real retrieval and stores the
        ''' outcome, and later calls return the stored string even if the GIMS link has changed
        ''' since.
        ''' </summary>
        Public Function Test() As String Implements interfaceSpaceStationAGGSO.Test
            If cachedTest = False Then
                If Main.ITU_GIMS Is Nothing Then
                    strTest = "ITU GIMS software not installed, or not working correctly."
                Else
                    Try
                        Dim strError As String = ""
                        ' Cleared before the retrieval so the test exercises the current link and
                        ' data.
                        cachedCustom = Nothing
                        Dim objCustom As Custom = ToCustom(strError)
                        ' ToCustom leaves strError empty when retrieval succeeds, so an empty
                        ' result means the data is usable.
                        strTest = strError
                    Catch ex As ITUAPI.GIMS.GIMSException
                        ' A GIMSException that reaches this point is reported as text instead of
                        ' propagating out of Test.
                        strTest = "ITU GIMS API reported the following error: '" & ex.Message & "'"
                    End Try
                End If
                cachedTest = True
            End If
            Return strTest
        End Function
        Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAGGSO.OrbitalPosition
            Dim strError As String = ""
            Dim objCustom As Custom = ToCustom(strError)
            If strError <> "" OrElse objCustom Is Nothing Then
                If strError <> "" Then
                    Throw New AGGSO_SpaceStationException(strError)
                Else
                    Throw New AGGSO_SpaceStationException("No AG/GSO data found.")
                End If
            End If

            Return objCustom.OrbitalPosition
        End Function
        ''' <summary>
        ''' Returns a moved Custom, not a GIMS, because a notice held in the database has a fixed
        ''' position; the Custom is cloned first so the object ToCustom returned stays at its
        ''' original position.
        ''' </summary>
        Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.MoveOrbitalPosition
            Dim strError As String = ""
            Dim objCustom As Custom = ToCustom(strError)
            If strError <> "" OrElse objCustom Is Nothing Then
                If strError <> "" Then
                    Throw New AGGSO_SpaceStationException(strError)
                Else
                    Throw New AGGSO_SpaceStationException("No AG/GSO data found.")
                End If
            End If

            Dim objNew As Custom = CType(objCustom.Clone, Custom)
            objNew.MoveOrbitalPosition(sngPos)
            Return objNew
        End Function
        ''' <summary>
        ''' Builds a Custom from the database, or returns Nothing with strError set when the GIMS
        ''' link is absent or the API raises a GIMSException; polarisation is always requested as
        ''' double linear.
        ''' </summary>
        Public Function ToCustom(Optional ByRef strError As String = "") As Custom Implements interfaceSpaceStationAGGSO.ToCustom
            If cachedCustom Is Nothing Then
                If Main.ITU_GIMS Is Nothing Then
                    strError = "Link to the ITU GIMS software is missing, or not functioning correctly."
                    Return Nothing
                Else
                    Dim objCustom As New Custom
                    objCustom.blnCoPolar = blnCoPolar
                    Try
                        ' A custom data source opens the private database by name and path; every
                        ' other source opens the default one.
                        If GIMSDB.dataSource = ITUAPI.GIMS.GIMSDB.enumDataSource.CustomGIMSDB Then
                            Main.ITU_GIMS.OpenPrivateDB(GIMSDB.Name, GIMSDB.Path)
                        Else
                            Main.ITU_GIMS.OpenDefaultDB()
                        End If
                        Select Case Direction
                            Case ITUAPI.SHAPEDBEAM.Direction.Uplink
                                objCustom.Data = Main.ITU_GIMS.RetrieveGSOData(NoticeID, Beam, ITUAPI.GIMS.Direction.UpLink, ITUAPI.GIMS.Polarisation.DoubleLinearPolarisation)
                            Case ITUAPI.SHAPEDBEAM.Direction.Downlink
                                objCustom.Data = Main.ITU_GIMS.RetrieveGSOData(NoticeID, Beam, ITUAPI.GIMS.Direction.DownLink, ITUAPI.GIMS.Polarisation.DoubleLinearPolarisation)
                        End Select
                        Return objCustom
                    Catch ex As ITUAPI.GIMS.GIMSException
                        strError = ex.Message
                        Return Nothing
                    Finally
                        ' Finally runs after either Return, so the database is closed on success
                        ' and on a GIMSException alike.
                        Main.ITU_GIMS.Close()
                    End Try
                End If

            Else
                Return cachedCustom
            End If
        End Function
    End Class

    ''' <summary>
    ''' Gives the same gain at every longitude outside the obscured zone of one orbital location,
    ''' without any external software.
    ''' </summary>
    <Serializable>
    Public Class Simple
        Implements interfaceSpaceStationAGGSO

        Public OrbitalLocation As Single
        Public Gain As Single
        Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationAGGSO.blnCoPolar

        ''' <summary>
        ''' Omitting sngGain gives a gain of 0, the Single value of Nothing.
        ''' </summary>
        Public Sub New(sngOrbitalLocation As Single, Optional sngGain As Single = Nothing, Optional _blnCoPolar As Boolean = True)
            OrbitalLocation = sngOrbitalLocation
            Gain = sngGain
            blnCoPolar = _blnCoPolar
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is Simple Then
                Dim t As Simple = CType(obj, Simple)
                If blnCoPolar <> t.blnCoPolar Then Return False
                If OrbitalLocation <> t.OrbitalLocation Then Return False
                ' Single values are compared exactly, with no tolerance.
                If Gain <> t.Gain Then Return False

                Return True
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        <NonSerialized>
        Private cachedCustom As Custom = Nothing
        ''' <summary>
        ''' Returns Nothing when the longitude lies in the obscured zone for OrbitalLocation,
        ''' otherwise the flat Gain; only sat_pos is set on the GSO_Data used for the check.
        ''' </summary>
        Public Function GainGSO(longitude As Single) As Single? Implements interfaceSpaceStationAGGSO.GainGSO
            Dim objGSO As New GSO_Data With {.sat_pos = OrbitalLocation}
            If objGSO.InObscuredZone(longitude) Then
                Return Nothing
            Else
                Return Gain
            End If
        End Function
        ''' <summary>
        ''' Produces one entry per input point, in the same order: Nothing inside the obscured zone,
        ''' Gain elsewhere; an empty list skips the loop and returns an empty list.
        ''' </summary>
        Public Function lstGainGSO(points As List(Of Single), objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAGGSO.lstGainGSO
            Dim lstGain As New List(Of Single?)
            Dim objGSO As New GSO_Data With {.sat_pos = OrbitalLocation}
            Dim intCount As Integer = points.Count - 1
            For i As Integer = 0 To intCount
                ' Percentage is 100*i/intCount; with 5 points intCount is 4, so i=2 reports 50 and
                ' the last point reports 100; Math.Max stops a single point from dividing by zero
                ' and reports 0.
                If objProgress IsNot Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(CInt(100 * i / Math.Max(intCount, 1)), ""))
                If objGSO.InObscuredZone(points(i)) Then
                    lstGain.Add(Nothing)
                Else
                    lstGain.Add(Gain)
                End If
                ' Checked after each point, so a cancelled token throws OperationCanceledException
                ' and the partial list is discarded.
                ct.ThrowIfCancellationRequested()
            Next
            Return lstGain
        End Function
        Public Function Clone() As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.Clone
            Return New Simple(OrbitalLocation, Gain, blnCoPolar)
        End Function
        Public Overrides Function ToString() As String Implements interfaceSpaceStationAGGSO.ToString
            Return "Simple AG/GSO Data"
        End Function
        ''' <summary>
        ''' No external link is involved, so there is never anything to report.
        ''' </summary>
        Public Function Test() As String Implements interfaceSpaceStationAGGSO.Test
            Return ""
        End Function
        Public Function ObscuredZone() As PointF? Implements interfaceSpaceStationAGGSO.ObscuredZone
            Dim objGSO As New GSO_Data With {.sat_pos = OrbitalLocation}
            Return objGSO.ObscuredZone
        End Function
        Public Function InObscuredZone(lng As Single) As Boolean Implements interfaceSpaceStationAGGSO.InObscuredZone
            Dim objGSO As New GSO_Data With {.sat_pos = OrbitalLocation}
            Return objGSO.InObscuredZone(lng)
        End Function
        Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAGGSO.OrbitalPosition
            Return OrbitalLocation
        End Function
        ''' <summary>
        ''' Returns a copy in both branches, so the original object is never changed.
        ''' </summary>
        Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.MoveOrbitalPosition
            If sngPos = OrbitalLocation Then
                Return Clone()
            Else
                Dim sng As Simple = CType(Clone(), Simple)
                sng.OrbitalLocation = sngPos
                Return sng
            End If
        End Function
        ''' <summary>
        ''' Builds a Custom whose GSO_Data is generated from the location and flat gain; strError is
        ''' never set here.
        ''' </summary>
        Public Function ToCustom(Optional ByRef strError As String = "") As Custom Implements interfaceSpaceStationAGGSO.ToCustom
            If cachedCustom Is Nothing Then
                Dim objCustom As New Custom
                objCustom.blnCoPolar = blnCoPolar
                objCustom.Data = New GSO_Data
                objCustom.Data.GenerateFromSimple(OrbitalLocation, Gain)
                Return objCustom
            Else
                Return cachedCustom
            End If
        End Function
    End Class

    ''' <summary>
    ''' Builds its gain data from one ellipse element around OrbitalLocation with maxGain as the
    ''' peak; Test treats the ITU APL link as the dependency for that generation.
    ''' </summary>
    <Serializable>
    Public Class Ellipse
        Implements interfaceSpaceStationAGGSO
        Public Data As ITUAPI.GIMS.Elements.Ellipse
        Public maxGain As Single
        Public OrbitalLocation As Single
        Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationAGGSO.blnCoPolar

        Public Sub New()
        End Sub

        Public Sub New(_orbitalLocation As Single, _data As ITUAPI.GIMS.Elements.Ellipse, _maxGain As Single, Optional _blnCoPolar As Boolean = True)
            Data = _data
            maxGain = _maxGain
            OrbitalLocation = _orbitalLocation
            blnCoPolar = _blnCoPolar
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is Ellipse Then
                Dim t As Ellipse = CType(obj, Ellipse)
                If blnCoPolar <> t.blnCoPolar Then Return False
                If Data.Equals(t.Data) = False Then Return False
                If maxGain <> t.maxGain Then Return False
                If OrbitalLocation <> t.OrbitalLocation Then Return False

                Return True
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        <NonSerialized>
        Private cachedCustom As Custom = Nothing
        ''' <summary>
        ''' Generates the Custom once and keeps it in cachedCustom; later calls reuse it until Test
        ''' clears the field.
        ''' </summary>
        Private Sub RetrieveCustom()
            If cachedCustom Is Nothing Then
                Dim obj As New Custom
                obj.blnCoPolar = blnCoPolar
                obj.Data = New GSO_Data
                obj.Data.GenerateFromEllipse(OrbitalLocation, Data, maxGain, blnCoPolar)
                cachedCustom = obj
            End If
        End Sub

        ''' <summary>
        ''' Moves a point's longitude by the change in orbital position and normalises it with
        ''' CorrectLongitude; for example X=10 moved from 5 to 20 becomes 25. PointF is a structure
        ''' passed ByVal, so the caller's point is untouched.
        ''' </summary>
        Private Function MovePoint(oldSatPos As Single, newSatPos As Single, pt As PointF) As PointF
            pt.X -= oldSatPos
            pt.X += newSatPos
            pt.X = Antenna.GlobalRoutines.CorrectLongitude(pt.X)
            Return pt
        End Function

        ''' <summary>
        ''' Data is cloned, so moving the clone's centre leaves this object's ellipse as it was; the
        ''' cache is not carried over.
        ''' </summary>
        Public Function Clone() As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.Clone
            Return New Ellipse(OrbitalLocation, Data.Clone, maxGain, blnCoPolar)
        End Function
        ''' <summary>
        ''' The first call generates and caches the Custom; exceptions from generation propagate to
        ''' the caller.
        ''' </summary>
        Public Function GainGSO(longitude As Single) As Single? Implements interfaceSpaceStationAGGSO.GainGSO
            RetrieveCustom()
            If cachedCustom Is Nothing Then
                Return Nothing
            Else
                Return cachedCustom.GainGSO(longitude)
            End If
        End Function
        ''' <summary>
        ''' Uses only OrbitalLocation through GSO_Data's shared method, so no Custom is generated.
        ''' </summary>
        Public Function InObscuredZone(lng As Single) As Boolean Implements interfaceSpaceStationAGGSO.InObscuredZone
            Return GSO_Data.InObscuredZone(OrbitalLocation, lng)
        End Function
        Public Function lstGainGSO(points As List(Of Single), objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAGGSO.lstGainGSO
            RetrieveCustom()
            If cachedCustom Is Nothing Then
                Return Nothing
            Else
                Return cachedCustom.lstGainGSO(points, objProgress, ct)
            End If
        End Function
        ''' <summary>
        ''' The new object's ellipse centre moves by the same longitude shift as the station; its
        ''' cache is empty, so its gain data is regenerated at the new position.
        ''' </summary>
        Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.MoveOrbitalPosition
            If sngPos = OrbitalLocation Then
                Return Clone()
            Else
                Dim ell As Ellipse = CType(Clone, Ellipse)
                ell.OrbitalLocation = sngPos
                ' Reads the centre from this object's Data, which still holds the old position.
                ell.Data.centre = MovePoint(OrbitalLocation, sngPos, Data.centre)
                Return ell
            End If
        End Function
        Public Function ObscuredZone() As PointF? Implements interfaceSpaceStationAGGSO.ObscuredZone
            Return GSO_Data.ObscuredZone(OrbitalLocation)
        End Function
        Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAGGSO.OrbitalPosition
            Return OrbitalLocation
        End Function
        <NonSerialized>
        Private strTest As String = Nothing
        <NonSerialized>
        Private cachedTest As Boolean = False
        ''' <summary>
        ''' Runs at most once per instance: reports a missing APL link, or regenerates the Custom
        ''' and turns an APLException into a message; an empty string means success.
        ''' </summary>
        Public Function Test() As String Implements interfaceSpaceStationAGGSO.Test
            If cachedTest = False Then
                If Main.ITU_APL Is Nothing Then
                    strTest = "ITU APL software not installed, or not working correctly."
                Else
                    Try
                        ' Cleared so that RetrieveCustom really regenerates the data instead of
                        ' returning an earlier result.
                        cachedCustom = Nothing
                        RetrieveCustom()
                        strTest = ""
                    Catch ex As ITUAPI.APL.APLException
                        strTest = "ITU APL API reported the following error: '" & ex.Message & "'"
                    End Try
                End If
                cachedTest = True
            End If
            Return strTest
        End Function
        Public Overrides Function ToString() As String Implements interfaceSpaceStationAGGSO.ToString
            Return "Ellipse AG/GSO Data"
        End Function
        ''' <summary>
        ''' strError is never set; generation errors propagate as exceptions. The cached instance
        ''' itself is returned, so changes a caller makes to it are seen by this object's later gain
        ''' queries.
        ''' </summary>
        Public Function ToCustom(Optional ByRef strError As String = "") As Custom Implements interfaceSpaceStationAGGSO.ToCustom
            If cachedCustom Is Nothing Then
                RetrieveCustom()
            End If
            Return cachedCustom
        End Function
    End Class

    ''' <summary>
    ''' Same as Ellipse but combines a list of ellipse elements into one set of gain data.
    ''' </summary>
    <Serializable>
    Public Class Ellipses
        Implements interfaceSpaceStationAGGSO
        Public lstData As New List(Of ITUAPI.GIMS.Elements.Ellipse)
        Public maxGain As Single
        Public OrbitalLocation As Single
        Public Property blnCoPolar As Boolean = True Implements interfaceSpaceStationAGGSO.blnCoPolar

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies the elements into this instance's own list, so adding to or removing from the
        ''' caller's list later has no effect here.
        ''' </summary>
        Public Sub New(_orbitalLocation As Single, _data As List(Of ITUAPI.GIMS.Elements.Ellipse), _maxGain As Single, Optional _blnCoPolar As Boolean = True)
            For Each el In _data
                lstData.Add(el)
            Next
            maxGain = _maxGain
            OrbitalLocation = _orbitalLocation
            blnCoPolar = _blnCoPolar
        End Sub

        ''' <summary>
        ''' Lists must have the same length and match element by element in order; the same ellipses
        ''' in a different order are not equal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is Ellipses Then
                Dim t As Ellipses = CType(obj, Ellipses)
                If blnCoPolar <> t.blnCoPolar Then Return False
                If lstData.Count = t.lstData.Count Then
                    Dim intCount As Integer = lstData.Count - 1
                    For i As Integer = 0 To intCount
                        If lstData(i).Equals(t.lstData(i)) = False Then Return False
                    Next
                Else
                    Return False
                End If
                If maxGain <> t.maxGain Then Return False
                If OrbitalLocation <> t.OrbitalLocation Then Return False

                Return True
            Else
                Return MyBase.Equals(obj)
            End If
        End Function

        <NonSerialized>
        Private cachedCustom As Custom = Nothing
        Private Sub RetrieveCustom()
            If cachedCustom Is Nothing Then
                Dim obj As New Custom
                obj.blnCoPolar = blnCoPolar
                obj.Data = New GSO_Data
                ' The array is taken from the list at generation time; later changes to lstData do
                ' not reach an already cached Custom.
                obj.Data.GenerateFromEllipses(OrbitalLocation, lstData.ToArray, maxGain, blnCoPolar)
                cachedCustom = obj
            End If
        End Sub

        Private Function MovePoint(oldSatPos As Single, newSatPos As Single, pt As PointF) As PointF
            pt.X -= oldSatPos
            pt.X += newSatPos
            pt.X = Antenna.GlobalRoutines.CorrectLongitude(pt.X)
            Return pt
        End Function

        ''' <summary>
        ''' Each element is cloned so that MoveOrbitalPosition can change centres on the copy
        ''' without touching this object.
        ''' </summary>
        Public Function Clone() As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.Clone
            Dim lstNew As New List(Of ITUAPI.GIMS.Elements.Ellipse)
            For Each ell In lstData
                lstNew.Add(ell.Clone)
            Next
            Return New Ellipses(OrbitalLocation, lstNew, maxGain, blnCoPolar)
        End Function
        Public Function GainGSO(longitude As Single) As Single? Implements interfaceSpaceStationAGGSO.GainGSO
            RetrieveCustom()
            If cachedCustom Is Nothing Then
                Return Nothing
            Else
                Return cachedCustom.GainGSO(longitude)
            End If
        End Function
        Public Function InObscuredZone(lng As Single) As Boolean Implements interfaceSpaceStationAGGSO.InObscuredZone
            Return GSO_Data.InObscuredZone(OrbitalLocation, lng)
        End Function
        Public Function lstGainGSO(points As List(Of Single), objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAGGSO.lstGainGSO
            RetrieveCustom()
            If cachedCustom Is Nothing Then
                Return Nothing
            Else
                Return cachedCustom.lstGainGSO(points, objProgress, ct)
            End If
        End Function
        Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAGGSO Implements interfaceSpaceStationAGGSO.MoveOrbitalPosition
            If sngPos = OrbitalLocation Then
                Return Clone()
            Else
                Dim objNew As Ellipses = CType(Clone, Ellipses)
                objNew.OrbitalLocation = sngPos
                For i As Integer = 0 To objNew.lstData.Count - 1
                    ' Each centre is read from this object's list, which still holds the old
                    ' position, and written to the clone's element at the same index.
                    objNew.lstData(i).centre = MovePoint(OrbitalLocation, sngPos, lstData(i).centre)
                Next
                Return objNew
            End If
        End Function
        Public Function ObscuredZone() As PointF? Implements interfaceSpaceStationAGGSO.ObscuredZone
            Return GSO_Data.ObscuredZone(OrbitalLocation)
        End Function
        Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAGGSO.OrbitalPosition
            Return OrbitalLocation
        End Function
        <NonSerialized>
        Private strTest As String = Nothing
        <NonSerialized>
        Private cachedTest As Boolean = False
        Public Function Test() As String Implements interfaceSpaceStationAGGSO.Test
            If cachedTest = False Then
                If Main.ITU_APL Is Nothing Then
                    strTest = "ITU APL software not installed, or not working correctly."
                Else
                    Try
                        cachedCustom = Nothing
                        RetrieveCustom()
                        strTest = ""
                    Catch ex As ITUAPI.APL.APLException
                        strTest = "ITU APL API reported the following error: '" & ex.Message & "'"
                    End Try
                End If
                cachedTest = True
            End If
            Return strTest
        End Function
        Public Function ToCustom(Optional ByRef strError As String = "") As Custom Implements interfaceSpaceStationAGGSO.ToCustom
            If cachedCustom Is Nothing Then
                RetrieveCustom()
            End If
            Return cachedCustom
        End Function
        ''' <summary>
        ''' Private but bound to the interface's ToString, so this text appears only when called
        ''' through an interfaceSpaceStationAGGSO reference; called on an Ellipses reference,
        ''' Object.ToString runs instead.
        ''' </summary>
        Private Function ToString2() As String Implements interfaceSpaceStationAGGSO.ToString
            Return "Ellipses AG/GSO Data"
        End Function
    End Class

    ''' <summary>
    ''' Thrown by the GIMS source when its data cannot be retrieved; the third constructor lets the
    ''' exception be rebuilt during serialization.
    ''' </summary>
    <Serializable>
    Public Class AGGSO_SpaceStationException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
End Namespace
