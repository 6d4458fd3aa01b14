Imports System.Threading
Imports ZendaDor

''' <summary>
''' The ITU library links (ITUAPI APL, GIMS, IDWM and SHAPEDBEAM, stand-ins in stubs/ITUAPI) through
''' the program's own antenna, service area and diagram classes, on the sample GIMS database
''' (Data\grefdb_sample.mdb, made from stubs/ITUAPI/Data/gims_sample.sql) and the stand-in's map.
''' </summary>
Public Class ITUTests

    Private Shared ReadOnly SampleGIMS As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "grefdb_sample.mdb")
    Private Const SampleNotice As Integer = 90000001

    Public Sub New()
        Main.ITU_APL = New ITUAPI.APL()
        Main.ITU_IDWM = New ITUAPI.IDWM()
        Main.ITU_GIMS = New ITUAPI.GIMS(SampleGIMS)
        Main.ITU_SHAPEDBEAM = New ITUAPI.SHAPEDBEAM(SampleGIMS)
    End Sub

    <Fact>
    Public Sub SpaceStationAplGain_FollowsAppendix30Pattern()
        ' RR Appendix 30 Annex 5 curve A, phi0 = 2 deg: -12 (phi/phi0)^2 to 1.58 phi0, -30 to 3.16 phi0,
        ' then -(17.5 + 25 log(phi/phi0)).
        Dim ant As New Antenna_SpaceStation.APL(0, "APSRR_401V01", New PointF(0, 0), 40, 2)

        Assert.Equal(37.0, ant.Gain(40, 1.0F).Value, 3)
        Assert.Equal(10.0, ant.Gain(40, 4.0F).Value, 3)
        Assert.Equal(40 - (17.5 + 25 * Math.Log10(5)), ant.Gain(40, 10.0F).Value, 3)
    End Sub

    <Fact>
    Public Sub EarthStationApl_GainFromReferenceDatabasePattern()
        ' Pattern 1 of the sample reference database: APERR_001V01, coefficients 32 and 25. GainMax 47.7
        ' gives D/lambda 100, so the side lobes follow 32 - 25 log(phi) below the first side lobe
        ' 2 + 15 log(100) = 32 dBi, and -10 dBi from 48 degrees.
        Main.ITU_REFDB_ANT_TYPE = New Database.AccessDatabase.LookupTable("ant_type", New Database.AccessDatabase(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Samples", "SpaceRefdb.mdb")))
        Dim ant As New Antenna_EarthStation.APL(True, 1, 47.7F, Nothing, Nothing, Nothing)

        Assert.Equal(47.7 - 0.0025 * (100 * 0.1) ^ 2, ant.Gain(0.1F).Value, 3)
        Assert.Equal(32 - 25 * Math.Log10(2), ant.Gain(2.0F).Value, 3)
        Assert.Equal(-10.0, ant.Gain(60.0F).Value, 3)
    End Sub

    <Fact>
    Public Sub EllipseAggso_UnknownPatternIsReportedByTest()
        Dim ell As New ITUAPI.GIMS.Elements.Ellipse With {.centre = New PointF(5, 47), .major = 3, .minor = 2, .pattern_code = "NO_SUCH_PATTERN"}
        Dim aggso As New AGGSO_SpaceStation.Ellipse(10, ell, 40)

        Assert.StartsWith("ITU APL API reported the following error", aggso.Test())
    End Sub

    <Fact>
    Public Sub CountryServiceArea_InsideAndGrid()
        Dim data As New ITUAPI.GIMS.ServiceArea_Data With {.sat_pos = 10,
            .regions = {New ITUAPI.GIMS.Elements.ServiceArea_Region With {.Name = "IDWM:F"}}}
        Dim sa As New ServiceArea_SpaceStation.Custom(data)

        Assert.True(sa.InsideSA(New PointF(2.35F, 48.85F)))     ' Paris
        Assert.False(sa.InsideSA(New PointF(-3.7F, 40.42F)))    ' Madrid

        ' Low resolution spaces the grid 200 km apart (about 14 points over France) plus border
        ' points at least 200 km apart; all of them within France's window.
        Dim grid As List(Of PointF) = sa.Grid(ServiceArea_SpaceStation.GridResolution.Low, Nothing, False, CancellationToken.None)
        Assert.InRange(grid.Count, 10, 60)
        Assert.All(grid, Sub(pt)
                             Assert.InRange(pt.X, -4.9F, 8.3F)
                             Assert.InRange(pt.Y, 42.3F, 51.2F)
                         End Sub)
    End Sub

    <Fact>
    Public Sub SampleNotice_DiagramsAndShapedBeamGain()
        Dim diag As New Diagrams_SpaceStation(New ITUAPI.GIMS.GIMSDB, SampleNotice, "EU1", ITUAPI.GIMS.Direction.Downlink, 10)

        Assert.NotNull(diag.antennaCO)
        Assert.NotNull(diag.antennaX)
        Assert.NotNull(diag.aggsoCO)
        Assert.Equal(1, diag.saCO.Count)
        ' IDWM:F, IDWM:D and a drawn polygon over Iberia, less IDWM:POR
        Assert.Equal({"D", "E", "F"}, diag.saCO(0).CountriesInside().ToArray())

        ' 5 E 47 N is the boresight; 9 E lies half way between the -3 dB (8 E) and -6 dB (10 E) contours.
        Assert.Equal(40.0F, diag.antennaCO.Gain(40, New PointF(5, 47), Antenna_SpaceStation.typGain.Wanted).Value, 3)
        Assert.InRange(diag.antennaCO.Gain(Nothing, New PointF(9, 47), Antenna_SpaceStation.typGain.Wanted).Value, -4.8F, -4.2F)
        ' A point the satellite at 10 E cannot see has no gain.
        Assert.Null(diag.antennaCO.Gain(Nothing, New PointF(-100, 40), Antenna_SpaceStation.typGain.Wanted))
    End Sub

End Class
