Imports System.Threading
Imports System.Threading.Tasks
Imports ZendaDor
Imports ZendaDor.Conversion

''' <summary>
''' The TLE orbit analysis: SGP4/SDP4 against the published verification cases (Vallado et al.
''' 2006, tcppver.out), the element-set checksum, and the Space-Track import through the stand-in
''' server (stubs/WebServer) on a free loopback port.
''' </summary>
Public Class TLETests

    ''' <summary>
    ''' One ISS element set, shared by the checksum test and the served catalogue. ISS_1 is the
    ''' newer of the two ISS sets served below.
    ''' </summary>
    Private Const ISS_0 As String = "ISS (ZARYA)"
    Private Const ISS_1 As String = "1 25544U 98067A   08264.51782528 -.00002182  00000-0 -11606-4 0  2927"
    Private Const ISS_2 As String = "2 25544  51.6416 247.4627 0006703 130.5360 325.0288 15.72125391563537"

    ''' <summary>Position (km) and velocity (km/s) 360 minutes after epoch, as published.</summary>
    <Theory>
    <InlineData("1 00005U 58002B   00179.78495062  .00000023  00000-0  28098-4 0  4753", "2 00005  34.2682 348.7242 1859667 331.7664  19.3264 10.82419157413667",
                -7154.03120202, -3783.17682504, -3536.19412294, 4.741887409, -4.151817765, -2.093935425)>
    <InlineData("1 09880U 77021A   06176.56157475  .00000421  00000-0  10000-3 0  9814", "2 09880  64.5968 349.3786 7069051 270.0229  16.3320  2.00813614112380",
                328.74217398, 19554.9204738, 40558.26246145, -1.593281066, 0.126772913, -0.359627307)>
    <InlineData("1 28626U 05008A   06176.46683397 -.00000205  00000-0  10000-3 0  2190", "2 28626   0.0019 286.9433 0000335  13.7918  55.6504  1.00270176  4891",
                2467.44290178, 42093.60909959, 5.15062987, -3.0693418, 0.179976276, -0.000031739)>
    Public Sub Propagation_MatchesPublishedSgp4Cases(line1 As String, line2 As String, x As Double, y As Double, z As Double, vx As Double, vy As Double, vz As Double)
        ' Mean motions of 10.82, 2.008 and 1.0027 revolutions per day give periods of about 133,
        ' 717 and 1436 minutes. Under the 225-minute rule, the first case therefore runs the
        ' near-Earth model and the other two the deep-space one. The name is empty because only
        ' the two element lines are needed.
        Dim objData As New TLEModel.Data(New TLEModel.TLE("", line1, line2))
        Dim objPos = objData.Propagate(objData.Epoch.AddMinutes(360))

        ' IsError is checked first, with ErrorString as the failure text, so a propagation error
        ' shows its own message rather than a coordinate mismatch.
        Assert.False(objPos.IsError, objPos.ErrorString)
        ' Three decimals on kilometres is one metre; six decimals on km/s is one millimetre per
        ' second.
        Assert.Equal(x, objPos.r.X, 3)
        Assert.Equal(y, objPos.r.Y, 3)
        Assert.Equal(z, objPos.r.Z, 3)
        Assert.Equal(vx, objPos.v.X, 6)
        Assert.Equal(vy, objPos.v.Y, 6)
        Assert.Equal(vz, objPos.v.Z, 6)
    End Sub

    <Fact>
    Public Sub GeostationarySatellite_NominalPositionIsItsSlot()
        ' 2005-008A (NORAD 28626) is stationed at 85.15 deg. W.
        Dim objData As New TLEModel.Data(New TLEModel.TLE("0 XM-3", "1 28626U 05008A   06176.46683397 -.00000205  00000-0  10000-3 0  2190", "2 28626   0.0019 286.9433 0000335  13.7918  55.6504  1.00270176  4891"))
        ' Propagating zero minutes from epoch keeps drift out of the check.
        Dim objPos = objData.Propagate(objData.Epoch)

        ' An inclination of 0.0019 degrees and a mean motion of 1.0027 revolutions per day make
        ' this a geostationary set. Its latitude stays within 0.05 degrees and its altitude near
        ' the geostationary height of about 35786 km. West longitudes are negative, so the slot
        ' reads as about -85.15.
        Assert.True(objData.IsGeoStationary)
        Assert.InRange(objData.GetNominalPosition(objData.Epoch), -85.3, -85.0)
        Assert.InRange(objPos.Latitude(Output.type.deg), -0.05, 0.05)
        Assert.InRange(objPos.Altitude, 35770.0, 35800.0)
        ' The leading "0 " of the name line is stripped from SatelliteName.
        Assert.Equal("XM-3", objData.SatelliteName)
    End Sub

    <Fact>
    Public Sub MalformedTLE_IsRefusedWithItsChecksumMessage()
        Dim strBad As String = ISS_1.Substring(0, 30) & "9" & ISS_1.Substring(31)

        ' The TLE constructor checks the lines itself and throws. Its message names both the
        ' failed check and the line that failed.
        Dim ex = Assert.Throws(Of FormatException)(Function() New TLEModel.TLE(ISS_0, strBad, ISS_2))
        Assert.Contains("checksum", ex.Message)
        Assert.Contains("Line 1", ex.Message)
    End Sub

    Private Shared Function StartStandIn(strUser As String, strPassword As String) As WebServer.Server
        ' Two ISS sets ten days apart and one geostationary set, as three-line entries joined with
        ' line feeds.
        Dim strData As String = String.Join(vbLf, {ISS_0, ISS_1, ISS_2,
            ISS_0, "1 25544U 98067A   08254.51782528 -.00002182  00000-0 -11606-4 0  2926", "2 25544  51.6416 297.4627 0006703 130.5360 325.0288 15.72125391562104",
            "0 XM-3", "1 28626U 05008A   06176.46683397 -.00000205  00000-0  10000-3 0  2190", "2 28626   0.0019 286.9433 0000335  13.7918  55.6504  1.00270176  4891"})
        ' FreePort picks an unused loopback port, so no fixed port is needed.
        Dim objServer As New WebServer.Server(WebServer.Server.FreePort())
        ' The site accepts only the credentials passed in, while the options below always carry
        ' the same pair. The caller therefore decides whether the login succeeds.
        objServer.Add(New WebServer.SpaceTrackSite(strData, strUser, strPassword))
        objServer.Start()
        ' The address, the credentials and PATH_USER are shared statics, so each call overwrites
        ' what an earlier test left.
        Options.Options.SpaceTrackAddress = objServer.Address
        Options.Options.SpaceTrackUsername = "analyst"
        Options.Options.SpaceTrackPassword = "secret"
        Main.PATH_USER = New DirectoryInfo(Path.GetTempPath())
        Return objServer
    End Function

    <Fact>
    Public Sub SpaceTrackImport_LatestAndDateRangeThroughStandIn()
        Using objServer As WebServer.Server = StartStandIn("analyst", "secret")
            Dim objSpaceTrack As New Database.SpaceTrack()

            ' Result blocks until the task ends. The latest set for 25544 is the later of the two
            ' ISS epochs, which is ISS_1.
            Dim objLatest As TLEModel.TLE = objSpaceTrack.RetrieveTLE("25544", CancellationToken.None).Result
            Assert.Equal(ISS_1, objLatest.Line1)
            Assert.Equal("ISS (ZARYA)", objLatest.Name)

            ' Only the older ISS set has its epoch inside the requested two weeks. The newer set
            ' is ten days later and falls outside.
            Dim lstRange = objSpaceTrack.RetrieveTLE("25544", New Date(2008, 9, 1), New Date(2008, 9, 15), CancellationToken.None).Result
            Assert.Single(lstRange)
            Assert.Equal(New Date(2008, 9, 10), lstRange(0).Epoch.Date)
        End Using
    End Sub

    <Fact>
    Public Sub SpaceTrackImport_WrongPasswordIsReported()
        Using objServer As WebServer.Server = StartStandIn("analyst", "other")
            ' Result wraps the fault in an AggregateException, whose inner exception is the
            ' HandledError raised for the failed login.
            Dim ex = Assert.Throws(Of AggregateException)(Function() New Database.SpaceTrack().RetrieveTLE("25544", CancellationToken.None).Result)
            Dim objError = Assert.IsType(Of ErrorHandling.HandledError)(ex.InnerException)
            Assert.Contains("Username and Password", objError.strMessage)
        End Using
        ' A server that refuses the login itself (no Space-Track site here, so 404) is reported the same way.
        Using objServer As New WebServer.Server(WebServer.Server.FreePort())
            objServer.Start()
            Options.Options.SpaceTrackAddress = objServer.Address
            Dim ex = Assert.Throws(Of AggregateException)(Function() New Database.SpaceTrack().RetrieveTLE("25544", CancellationToken.None).Result)
            Assert.Contains("Username and Password", Assert.IsType(Of ErrorHandling.HandledError)(ex.InnerException).strMessage)
        End Using
    End Sub

    <Fact>
    Public Sub SpaceTrackUpdate_FillsTheDatabase()
        Using objServer As WebServer.Server = StartStandIn("analyst", "secret")
            Dim objFile As New FileInfo(Path.Combine(Path.GetTempPath(), "tle-test-" & Guid.NewGuid().ToString("N") & ".mdb"))
            Dim objSpaceTrack As New Database.SpaceTrack()
            Try
                Dim intCount As Integer = Task.Run(Function() objSpaceTrack.Update(objFile, New Progress(Of Database.UpdateDatabaseProgress), CancellationToken.None)).Result

                ' Two objects in the catalogue and their two latest element sets.
                Assert.Equal(4, intCount)
                ' Ordered by catalogue number, row 0 is the ISS, which has no nominal longitude,
                ' and row 1 is the geostationary set, whose longitude matches its slot.
                Dim dt As System.Data.DataTable = objSpaceTrack.ToAccessDatabase(objFile).PerformQuery("SELECT NORAD_CAT_ID, LONG_NOM FROM tle_latest ORDER BY NORAD_CAT_ID")
                Assert.Equal(2, dt.Rows.Count)
                Assert.True(IsDBNull(dt.Rows(0)("LONG_NOM")))
                Assert.InRange(CDbl(dt.Rows(1)("LONG_NOM")), -85.3, -85.0)
            Finally
                ' Refresh makes Exists reflect the file that Update created after this FileInfo
                ' was made.
                objFile.Refresh()
                If objFile.Exists Then objFile.Delete()
            End Try
        End Using
    End Sub

End Class
