Imports ZendaDor

''' <summary>
''' The analysis, calculation and report jobs: the overall Appendix 8 and aggregate
''' Appendix 30B calculation forms, an analysis form fed from the sample SRS database behind its
''' licence, and a report file written from that database. Each test sets the module status it needs
''' by its own call and puts it back.
''' </summary>
Public Class AnalysisTests

    ''' <summary>
    ''' Every sample database and schema text the tests open is found under this Data folder beside
    ''' the test binaries, so those files must be copied to the output directory.
    ''' </summary>
    Private Shared ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")
    ''' <summary>
    ''' The sample SRS database shared by the analysis, report and IFIC tests; SampleSource and
    ''' SampleIFICSetup both open it.
    ''' </summary>
    Private Shared ReadOnly SampleSRS As String = Path.Combine(DataDir, "Samples", "SRS_sample.mdb")

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so this constructor re-links the
    ''' program's shared Main fields before each one; being shared, whatever a test leaves in them
    ''' stays visible until the next construction.
    ''' </summary>
    Public Sub New()
        ' The program's default GIMS database, as Startup links it from the program's Data folder.
        Main.ITU_GIMS = New ITUAPI.GIMS(Path.Combine(DataDir, "grefdb_sample.mdb"))
        ' The shaped-beam reader is pointed at the same sample GIMS file as the GIMS reader.
        Main.ITU_SHAPEDBEAM = New ITUAPI.SHAPEDBEAM(Path.Combine(DataDir, "grefdb_sample.mdb"))
        ' The APL, world map and antenna types as Initialisation links them: the sample pair's beams are ellipses.
        Main.ITU_APL = New ITUAPI.APL()
        Main.ITU_IDWM = New ITUAPI.IDWM()
        ' The antenna-type lookup reads the ant_type table of the sample space reference database,
        ' not the GIMS file.
        Main.ITU_REFDB_ANT_TYPE = New Database.AccessDatabase.LookupTable("ant_type", New Database.AccessDatabase(Path.Combine(DataDir, "Samples", "SpaceRefdb.mdb")))
    End Sub

    ''' <summary>
    ''' Returns a fresh DataSourceItem over a new connection to the sample SRS database on each
    ''' call, registered under the SNS7_0 schema. Several tests call it only for its side effect of
    ''' putting that schema into Main.SCHEMAS, which other sources, templates and the report name by
    ''' key.
    ''' </summary>
    Private Shared Function SampleSource() As OutputTreeObjects.DataSourceItem
        ' The schema is parsed only on the first call; later calls and later tests reuse the entry
        ' already in the shared dictionary.
        If Not Main.SCHEMAS.ContainsKey("SNS7_0") Then Main.SCHEMAS("SNS7_0") = Main.LoadSchemaText(New FileInfo(Path.Combine(DataDir, "SNS7_0.schema.txt")))
        Return New OutputTreeObjects.DataSourceItem("SRS sample", New Database.AccessDatabase(SampleSRS), "SNS7_0")
    End Function

    ''' <summary>
    ''' The SNL Part-B reference made from the sample as the README says, written to strSNL and set
    ''' in the options, and the setup as the IFIC setup hands it on: the IFIC in which it publishes
    ''' SAMPLESAT-13E, the sample IFIC database and a template of France's networks in the sample SRS
    ''' database.
    ''' </summary>
    Private Shared Function SampleIFICSetup(ByVal strSNL As String) As IFIC_Processing.IFICSetupData
        ' Walks up from the test binaries' folder until an ancestor holds the SNL stub script;
        ' there is no stop at the file-system root, so the script must exist in some ancestor
        ' folder.
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(dir.FullName, "stubs", "WebServer", "Data", "snl-fin.sql")) : dir = dir.Parent : Loop
        ' Builds the SNL Part-B database by piping the script into sqlite3 through sh, so both
        ' must be on the path; the paths are single-quoted for the shell. WaitForExit makes sure
        ' the file is complete before it is opened below.
        Using p = Process.Start(New ProcessStartInfo("sh", "-c ""sqlite3 '" & strSNL & "' < '" & Path.Combine(dir.FullName, "stubs", "WebServer", "Data", "snl-fin.sql") & "'""") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        ' The program's option now points at the temporary file; callers save the old value
        ' beforehand and put it back in their Finally blocks.
        Options.Options.SNLPartBLocation = strSNL
        Main.PATH_USER = New DirectoryInfo(Path.GetTempPath)
        Main.DB_SNLB = New Database.SNLPartB
        ' The SNL_B schema is read again on every call, replacing any earlier entry, unlike
        ' SNS7_0, which is loaded once.
        Main.SCHEMAS("SNL_B") = Main.LoadSchemaText(New FileInfo(Path.Combine(DataDir, "SNL_B.schema.txt")))
        ' Called only for its side effect: SNS7_0 must be in Main.SCHEMAS before the DatabaseData
        ' entries below name it.
        SampleSource()
        Dim setup As New IFIC_Processing.IFICSetupData
        ' The IFIC number and date come from the publication row of notice 100001 in the freshly
        ' built SNL file; Rows(0) throws if the script wrote no such row, so the setup fails
        ' early.
        setup.IFICData = New IFIC_Processing.IFICInformation(New Database.AccessDatabase(strSNL).PerformQuery("SELECT wic_no, d_wic FROM publication WHERE ntc_id = 100001").Rows(0))
        setup.IFICDatabase = New IFIC_Processing.DatabaseData("SNS7_0", Path.Combine(DataDir, "Samples", "IFIC2900.mdb"), Nothing)
        setup.Template = New IFIC_Processing.IFICTemplate With {.Name = "France sample"}
        ' The template's administration is the adm row with code F from the sample space reference
        ' database; Rows(0) needs at least one such row.
        setup.Template.Admin = New IFIC_Processing.AdminInformation(New Database.AccessDatabase(Path.Combine(DataDir, "Samples", "SpaceRefdb.mdb")).PerformQuery("SELECT * FROM adm WHERE adm = 'F'").Rows(0))
        ' The template searches the sample SRS database, the same one SampleSource opens.
        setup.Template.lstData.Add(New IFIC_Processing.DatabaseData("SNS7_0", SampleSRS, Nothing))
        Return setup
    End Function

    ' Written to a file and read back by the program's own serialization, as File > Exit and the next start do.
    Private Shared Function ThroughTabFile(Of T)(ByVal obj As T) As T
        ' GetTempFileName already creates an empty file; SaveToSerialization writes over it.
        Dim strFile As String = Path.GetTempFileName
        Try
            Main.SaveToSerialization(strFile, obj)
            ' The cast back to T checks that the program's loader returns the type it was given;
            ' the Finally deletes the file even when the save, load or cast throws.
            Return CType(Main.LoadFromSerialization(strFile, Nothing), T)
        Finally
            File.Delete(strFile)
        End Try
    End Function

    ''' <summary>
    ''' Runs job with the module marked Purchased and returns its value. The old status is read
    ''' first and written back in Finally, so a failing assertion or exception inside the job still
    ''' leaves the shared module as it was for the next test. Anything that needs the licence, such
    ''' as unlocking, adding data or calculating, must happen inside job; tests that need no value
    ''' return one anyway to fit Func(Of T).
    ''' </summary>
    Private Shared Function WithModule(Of T)(ByVal objModule As Main.ModuleStatus, ByVal job As Func(Of T)) As T
        Dim old As Main.ModuleStatus.enumStatus = objModule.Status
        objModule.Status = Main.ModuleStatus.enumStatus.Purchased
        Try
            Return job()
        Finally
            objModule.Status = old
        End Try
    End Function

    <Fact>
    Public Sub Appendix8OverallCaseI_KeepsTheBranchWithTheLargerDeltaToverT()
        ' The downlink ΔT of 60 K is added to the uplink ΔT of 6 K multiplied by each branch's
        ' linear transmission gain, as the comments below trace.
        Dim init As New frmAppendix8_Overall_CaseI.InitObject
        With init.currentData.Data
            .DownlinkDeltaT = 60 : .UplinkDeltaT = 6
            .NoiseTemperatureLow = 600 : .GainLow = 10        ' 6 x 10 + 60 = 120 K over 600 K = 20 %
            .NoiseTemperatureHigh = 1500 : .GainHigh = 15     ' 6 x 31.6 + 60 = 249.7 K over 1500 K = 16.6 %
        End With
        Dim frm As New frmAppendix8_Overall_CaseI

        ' Initialize runs before the licence is granted, so the form starts locked.
        frm.Initialize(init)
        Assert.True(frm.IsLocked)                             ' no licence: locked
        ' Inside the licence UpdateLicence unlocks the form; SaveData then reads the inputs back
        ' from the form, so the result is computed from what Initialize put on screen rather than
        ' straight from init.
        Dim res As frmAppendix8_Overall_CaseI.gResult = WithModule(Main.MODULE_AP8, Function()
                                                                                   frm.UpdateLicence()
                                                                                   Dim saved = CType(frm.SaveData, frmAppendix8_Overall_CaseI.InitObject)
                                                                                   Return CType(frm.Result(saved.currentData.Data), frmAppendix8_Overall_CaseI.gResult)
                                                                               End Function)
        ' Checked after WithModule has restored the status: the unlock made by UpdateLicence
        ' inside the job remains.
        Assert.False(frm.IsLocked)
        ' All four values belong to the low branch, whose 20 % beats the high branch's 16.6 %: ΔT
        ' 120 K, gain 10 as entered, noise 600 K.
        Assert.Equal(120.0, res.DeltaT, 3)
        Assert.Equal(20.0, res.DeltaToverT, 3)
        Assert.Equal(10.0, res.TransmissionGain, 3)
        Assert.Equal(600, res.NoiseTemperature)
    End Sub

    <Fact>
    Public Sub Appendix30BAggregate_DegradationAgainstTheReferenceAndReportVariables()
        ' Reference min(21, C/N 26.99 + 7) = 21; C/I 25, 28 and 21 power-summed give 18.97, 2.03 dB below it.
        Dim init As New frmAppendix30B_A4_Aggregate.InitObject
        ' Downlink and uplink C/N of 30 dB each combine to 26.99 dB, since 1 / (0.001 + 0.001) =
        ' 500, which is 26.99 dB.
        With init.currentData
            .DownlinkCN = 30 : .UplinkCN = 30 : .DownlinkCI = 25 : .UplinkCI = 28
        End With
        Dim frm As New frmAppendix30B_A4_Aggregate
        ' Here Initialize is called inside the licence, so the form opens unlocked and SaveData
        ' returns the inputs it shows.
        Dim res As frmAppendix30B_A4_Aggregate.gResult = WithModule(Main.MODULE_AP30B_A4, Function()
                                                                                          frm.Initialize(init)
                                                                                          Return CType(frm.Result(CType(frm.SaveData, frmAppendix30B_A4_Aggregate.InitObject).currentData), frmAppendix30B_A4_Aggregate.gResult)
                                                                                      End Function)
        ' The third argument is the number of decimals Assert.Equal rounds both sides to before
        ' comparing.
        Assert.Equal(21.0F, res.ReferenceValue, 3)
        Assert.Equal(18.97F, res.CI, 2)
        Assert.Equal(2.03F, res.Degradation, 2)
        Assert.False(res.Pass)

        ' ConstructLocalVariables is shared and works from the raw input data, so the report
        ' values are derived again without the form.
        Dim vars As Dictionary(Of String, String) = frmAppendix30B_A4_Aggregate.ConstructLocalVariables(init.currentData)
        ' The expected text uses the same "0.00" pattern in the current culture, so the check
        ' holds whatever the decimal separator is.
        Assert.Equal(2.03.ToString("0.00"), vars("DEGRADATION"))
        Assert.Equal("Fail", vars("PASS"))
    End Sub

    <Fact>
    Public Sub AnalysisForm_TakesFilingsOnlyBehindItsLicence_AndKeepsThemWithTheTab()
        Dim frm As New frmAnalysis_CI
        ' Initialized with an empty InitObject and no licence.
        frm.Initialize(New frmAnalysis_CI.InitObject)
        ' Added while locked: the form takes nothing, so SaveData below still has no victim tree.
        frm.AddVictimData("All", SampleSource(), Nothing)
        Assert.True(frm.IsLocked)
        Assert.Null(CType(frm.SaveData, frmAnalysis_CI.InitObject).vData)

        ' Under the licence the same call is made again, and each side gets its own DataSourceItem
        ' on a fresh connection.
        Dim saved As frmAnalysis_CI.InitObject = WithModule(Main.MODULE_CI, Function()
                                                                          frm.AddVictimData("All", SampleSource(), Nothing)
                                                                          frm.AddInterfererData("All", SampleSource(), Nothing)
                                                                          ' Calculate returns the rows and also keeps them in
                                                                          ' the form, as the count check against SaveData's
                                                                          ' objResults shows.
                                                                          Dim rows As List(Of ctrlAnalysisResults.Row) = frm.Calculate()
                                                                          Dim obj = CType(frm.SaveData, frmAnalysis_CI.InitObject)
                                                                          Assert.Equal(rows.Count, obj.objResults.Rows.Count)
                                                                          ' SAMPLESAT-16E's downlink into SAMPLESAT-13E's earth stations, 3 degrees apart.
                                                                          Assert.Contains(rows, Function(r) r.Victim.Contains("SAMPLESAT-13E") AndAlso r.Interferer.Contains("SAMPLESAT-16E") AndAlso r.Value.HasValue)
                                                                          Return obj
                                                                      End Function)
        ' The six sample filings on each side, through a save to file and back as the tab does.
        Assert.Equal(6, saved.vData.Nodes.Count)
        Assert.Equal(6, saved.iData.Nodes.Count)
        ' The round trip goes through the program's own serializer, so both the filing trees and
        ' the result rows must survive it.
        Dim reloaded As frmAnalysis_CI.InitObject = ThroughTabFile(saved)
        Assert.Equal(6, reloaded.vData.Nodes.Count)
        ' Only the row count is compared after the reload, not the rows' contents.
        Assert.Equal(saved.objResults.Rows.Count, reloaded.objResults.Rows.Count)
    End Sub

    <Fact>
    Public Sub PFDDownlinkAnalysis_GivesTheKuBandArticle21RowOfEachSampleSatellite_AndKeepsItWithTheTab()
        Dim frm As New frmAnalysis_PFDDownlink
        frm.Initialize(New frmAnalysis_PFDDownlink.InitObject)
        ' All data is added and calculated inside the licence; the form is not used before it.
        Dim saved As frmAnalysis_PFDDownlink.InitObject = WithModule(Main.MODULE_PFD, Function()
                                                                                        frm.AddVictimData("All", SampleSource(), Nothing)
                                                                                        frm.AddInterfererData("All", SampleSource(), Nothing)
                                                                                        frm.Calculate()
                                                                                        Return CType(frm.SaveData, frmAnalysis_PFDDownlink.InitObject)
                                                                                    End Function)
        ' The rows checked below are those read back from the file, so this also checks that the
        ' PFD results survive the tab's save and load.
        saved = ThroughTabFile(saved)
        ' Table 21-4's 10.7 - 11.7 GHz limit on the FSS (station class EC) downlinks, -140 dBW/m2 in 4 kHz
        ' at the worst point: 16E's -62 dBW/Hz carrier passes, 13E's -20.5 dBW/Hz one exceeds it.
        Dim ku = saved.objResults.Rows.Where(Function(r) r.Detail.StartsWith("Article 21.16 Limit (Case 13): PFD ")).ToList
        ' Exactly one Ku-band Article 21 row for each of the two sample satellites.
        Assert.Equal(2, ku.Count)
        ' In these two rows a negative Value goes with Pass True and a positive one with Pass
        ' False.
        Assert.Contains(ku, Function(r) r.Interferer.Contains("SAMPLESAT-16E") AndAlso r.Frequency = "10950 - 11450 MHz" AndAlso r.Value < 0 AndAlso r.Pass = True)
        Assert.Contains(ku, Function(r) r.Interferer.Contains("SAMPLESAT-13E") AndAlso r.Value > 0 AndAlso r.Pass = False)
    End Sub

    <Fact>
    Public Sub PFDDownlinkForm_OpensEachResultWhoseVictimServiceAreaIsNotInTheBeamDiagrams()
        ' The victim group names service area 2; its beam's simple diagrams hold area 1 only.
        Dim vNotice As New Coordination.Data.cNoticeData With {.OrbitalPosition = 10}
        ' The victim group carries only a service-area number; unlike the interferer's group it
        ' holds no emission.
        Dim vBeam As New Coordination.Data.cBeamData(10), vGroup As New Coordination.Data.cGroupData With {.SANumber = 2}
        vNotice.AddBeam(vBeam) : vBeam.AddGroup(vGroup)
        Dim iNotice As New Coordination.Data.cNoticeData With {.OrbitalPosition = 13}
        Dim iBeam As New Coordination.Data.cBeamData(13), iGroup As New Coordination.Data.cGroupData, iEmiss As New Coordination.Data.cEmissionData
        ' The interferer's emission is the one every result below is built from.
        iNotice.AddBeam(iBeam) : iBeam.AddGroup(iGroup) : iGroup.AddEmission(iEmiss)
        ' One downlink result and one limit object are reused by all four constructors, so only
        ' the kind of result differs between them.
        Dim res As New Coordination.PFD_DownlinkGSO.Result With {.satLong = 13, .esLocation = New PointF(10, 45), .FiledPower = 10, .NecessaryBandwidth = 1000}
        Dim lim As New PFD_Downlink_Limits.Appendix30Annex1Case6a

        ' Opened from the coordination requirements (Annex 1, Annex 4, Resolution 554) or from a downlink result,
        ' each takes the placeholder area, as a group naming no area does.
        Dim inits = {New frmPFD_Downlink.InitObject(New Coordination.Appendix30_Annex1.ResultData(vGroup, New PointF(10, 45), iEmiss, res, lim)),
                     New frmPFD_Downlink.InitObject(New Coordination.Appendix30_Annex4.ResultData(vGroup, New PointF(10, 45), iEmiss, res, lim)),
                     New frmPFD_Downlink.InitObject(New Coordination.Appendix5.Res554Data(vGroup, New PointF(10, 45), iEmiss, res, lim)),
                     New frmPFD_Downlink.InitObject(New Coordination.PFD_DownlinkGSO.ResultDownlink(vGroup, iEmiss, New Frequencies, lim, res))}
        ' Assert.All runs the check for each of the four InitObjects and reports every one that
        ' fails.
        Assert.All(inits, Sub(init) Assert.Equal("SA", init.currentData.vSA.SAName))
        ' SA stays Nothing: no service-area shape is attached for the placeholder.
        Assert.All(inits, Sub(init) Assert.Null(init.currentData.vSA.SA))
    End Sub

    <Fact>
    Public Sub Appendix8Analysis_FailsAboveTheSixPercentOfAppendix8()
        Dim frm As New frmAnalysis_Appendix8
        ' The form is initialized before the licence, then fed and calculated inside it.
        frm.Initialize(New frmAnalysis_Appendix8.InitObject)
        ' Every row's Value and Pass are read with .Value below, so each row must carry both; the
        ' 6 % bound is inclusive.
        Dim rows As List(Of ctrlAnalysisResults.Row) = WithModule(Main.MODULE_AP8, Function()
                                                                                  frm.AddVictimData("All", SampleSource(), Nothing)
                                                                                  frm.AddInterfererData("All", SampleSource(), Nothing)
                                                                                  Return frm.Calculate()
                                                                              End Function)
        ' Each ΔT/T passes up to 6 %; SAMPLESAT-16E's downlink raises 13E's earth station noise well above it.
        Assert.All(rows, Sub(r) Assert.Equal(r.Value.Value <= 6, r.Pass.Value))
        Assert.Contains(rows, Function(r) r.Victim.Contains("SAMPLESAT-13E") AndAlso r.Interferer.Contains("SAMPLESAT-16E") AndAlso r.Value > 6 AndAlso Not r.Pass.Value)

        ' An uplink result at a specific earth station (13E's PARIS into its own UK1 beam, which has a
        ' pointing error) gives the ΔT/T that its Appendix 8 uplink tab gives when opened from it.
        Dim ap8 As New Coordination.Appendix8 With {.UsePriority = False}
        Dim uplinks As New List(Of Coordination.Appendix8.ResultCaseI_Uplink)
        AddHandler ap8.PerformedCalculation_CaseI_Uplink, Sub(s, e) uplinks.Add(CType(e.Result, Coordination.Appendix8.ResultCaseI_Uplink))
        ' The list is returned only to fit Func(Of T); the return value is not used.
        WithModule(Main.MODULE_AP8, Function()
                                        ' LoadNotices reads fresh notices for each side from new
                                        ' connections; both sides are the whole sample, with no
                                        ' search criteria and no cancellation.
                                        ap8.Run(frm.LoadNotices(SampleSource(), Nothing), frm.LoadNotices(SampleSource(), Nothing), Nothing, Threading.CancellationToken.None)
                                        Return uplinks
                                    End Function)
        Dim strError As String = ""
        Dim tab As Coordination.Appendix8.Result = frmAppendix8_Uplink.ConstructResult(New frmAppendix8_Uplink.InitObject(uplinks.Single).currentData, strError)
        Assert.Equal("", strError)
        ' Agreement to six decimals shows the tab rebuilds the inputs the engine used, the
        ' pointing error included.
        Assert.Equal(tab.DeltaToverT, uplinks.Single.Result.DeltaToverT, 6)
    End Sub

    <Fact>
    Public Sub Appendix30BAnnex4Analysis_PassesUpToFiveHundredthsOfADecibelOfDegradation()
        ' Only loads the SNS7_0 schema, which the Appendix 30B source below names.
        SampleSource()
        ' The Appendix 30B sample is read with the same SNS7_0 schema.
        Dim src As New OutputTreeObjects.DataSourceItem("AP30B sample", New Database.AccessDatabase(Path.Combine(DataDir, "Samples", "30B_2900.mdb")), "SNS7_0")
        ' byName builds an equality criterion on [com_el].[sat_name], so each side is cut down to
        ' the one satellite named.
        Dim byName = Function(s As String) New SQL.Search.SQLCriteria(New SQL.Search.SQLExpression("Name", "[com_el].[sat_name]", SQL.Search.typExpression.typString), SQL.Search.SQLCriteria.typCompOperator.equals, New SQL.Search.SQLValue(s, SQL.Search.typExpression.typString))
        Dim frm As New frmAnalysis_Appendix30B_A4
        frm.Initialize(New frmAnalysis_Appendix30B_A4.InitObject)
        Dim rows As List(Of ctrlAnalysisResults.Row) = WithModule(Main.MODULE_AP30B_A4, Function()
                                                                                        ' The victim side is limited to SAMPLE30B-10E and
                                                                                        ' the interferer side to SAMPLE30B-13E.
                                                                                        frm.AddVictimData("Plan", src, byName("SAMPLE30B-10E"))
                                                                                        frm.AddInterfererData("6.17", src, byName("SAMPLE30B-13E"))
                                                                                        Return frm.Calculate()
                                                                                    End Function)
        ' The Plan allotment's three test points against the § 6.17 submission 3 degrees away, then their
        ' aggregates: each degradation below its reference C/I passes up to 0.05 dB.
        Assert.Equal(6, rows.Count)
        ' The same inclusive rule as in the Appendix 8 test, with 0.05 dB in place of 6 %.
        Assert.All(rows, Sub(r) Assert.Equal(r.Value.Value <= 0.05, r.Pass.Value))
        ' Rows are picked by their frequency text; down keeps Calculate's order, so down(0) and
        ' down(2) rely on the test points coming out in that order.
        Dim down = rows.Where(Function(r) r.Frequency = "10700 - 10950 MHz").ToList
        Assert.Equal(3, down.Count)
        ' Degradation is the reference C/I minus the calculated one: 24 − 25.25 = −1.25, a
        ' negative degradation, so Paris passes.
        Assert.Equal(-1.25, down(0).Value.Value, 2)      ' Paris: C/I 25.25 dB against its accepted 24 dB
        Assert.Equal(1.16, down(2).Value.Value, 2)       ' Nantes: 25.49 dB against 26.65 dB
        ' Nantes: 26.65 − 25.49 = 1.16 dB, above 0.05 dB, so it fails.
        Assert.False(down(2).Pass.Value)
    End Sub

    <Fact>
    Public Sub RegulatoryReport_ListsTheCoordinatedNetworksInTheTemplateBands()
        ' The report is set up through its public fields: database, frequency template and arc.
        Dim rep As New Reports.RegulatoryAnalysis
        SampleSource()
        ' SampleSource above made sure SNS7_0 is loaded before this template names it.
        rep.objDatabase = New Reports.DatabaseTemplate("SRS sample", "SNS7_0", SampleSRS, Nothing)
        ' First throws if the default templates include none named "Ku-Band (unplanned)".
        rep.objFrequency = Reports.FrequencyTemplate.DefaultTemplates().First(Function(t) t.Name = "Ku-Band (unplanned)")
        ' An arc from 0 to 30 takes in the 13E network, whose 13.00 appears in the report line
        ' checked below.
        rep.objArc = New Tuple(Of Single, Single)(0, 30)

        ' CreateReport writes the report and returns the file's path; its argument is left as
        ' Nothing.
        Dim strFile As String = rep.CreateReport(Nothing)

        Dim strText As String = File.ReadAllText(strFile)
        Assert.StartsWith("{\rtf1", strText)
        Assert.Contains("GSO/NGSO Regulatory Analysis", strText)
        ' Coordination filings (ntf_rsn C) only: the 13E network (GSO, in the arc) before the LEO system.
        Dim iGSO As Integer = strText.IndexOf("SAMPLESAT-13E | F | 100001 | G | 13.00")
        Dim iNGSO As Integer = strText.IndexOf("SAMPLE-LEO | G | 200001 | N")
        ' IndexOf gives −1 for missing text, so iGSO > 0 needs the GSO line present, and iNGSO >
        ' iGSO needs the LEO line present and after it.
        Assert.True(iGSO > 0 AndAlso iNGSO > iGSO)
        Assert.Contains("Uplink 13750 - 14000 MHz", strText)
        Assert.DoesNotContain("SAMPLESAT-45W", strText)    ' notified (N), not a coordination filing
        ' The count line confirms exactly two networks, the 13E network and the LEO system.
        Assert.Contains("2 network(s).", strText)
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub IFICProcessing_OfTheSNLPartBSampleIFIC_GivesThe9_7RowsOfItsFiling()
        ' The SNL database lives in a temporary file; the old option value is kept so Finally can
        ' put it back.
        Dim strSNL As String = Path.GetTempFileName
        Dim strOldSNL As String = Options.Options.SNLPartBLocation
        Dim setup As IFIC_Processing.IFICSetupData = SampleIFICSetup(strSNL)

        Dim frm As New frmIFICProcessing
        Try
            ' The tab lists the IFIC's SNL Part-B rows and processes them as it opens.
            Dim tag As IFIC_Processing.ItemTag = WithModule(Main.MODULE_IFIC, Function()
                                                                                  ' Processing starts from Initialize inside the
                                                                                  ' licence, and the job holds the licence until the
                                                                                  ' polling below ends.
                                                                                  frm.Initialize(New frmIFICProcessing.InitObject(setup))
                                                                                  Dim t As IFIC_Processing.ItemTag = Nothing
                                                                                  Dim sw As Stopwatch = Stopwatch.StartNew
                                                                                  ' DoEvents pumps the message loop so the form's
                                                                                  ' background work can report back on this thread;
                                                                                  ' each pass reads the state through SaveData. The
                                                                                  ' loop stops when the one listed item is neither
                                                                                  ' NotPerformed nor InProcess, or after 60 seconds.
                                                                                  Do
                                                                                      Application.DoEvents()
                                                                                      Dim saved = CType(frm.SaveData, frmIFICProcessing.InitObject)
                                                                                      ' objListData is Nothing until the list is built;
                                                                                      ' Items.Single throws if the IFIC lists other than
                                                                                      ' one item.
                                                                                      If saved.objListData IsNot Nothing Then t = CType(saved.objListData.Items.Single.Tag, IFIC_Processing.ItemTag)
                                                                                  Loop Until (t IsNot Nothing AndAlso Not t.NotPerformed AndAlso Not t.InProcess) OrElse sw.Elapsed.TotalSeconds > 60
                                                                                  Return t
                                                                              End Function)
            ' Its Summary, 9.7 Affected Networks and 9.7 Group Analysis tabs: France's 13E network, its downlink group 1001.
            Assert.Equal(IFIC_Processing.ItemTag.enumprocessState.Completed, tag.processStateSC)
            ' Provision is compared as text, so its ToString must be exactly "9.7".
            Assert.Contains(tag.noticeSC, Function(n) n.Provision.ToString = "9.7" AndAlso n.Data.Any(Function(i) i.NoticeID = 100001))
            Assert.Contains(tag.groupSC, Function(g) g.Provision.ToString = "9.7" AndAlso g.Data.Any(Function(i) i.GroupID = 1001))
        Finally
            ' Dispose, restoring the option and deleting the file run even when processing times
            ' out or an assertion fails.
            frm.Dispose()
            Options.Options.SNLPartBLocation = strOldSNL
            File.Delete(strSNL)
        End Try
    End Sub

    ''' <summary>The IFIC setup closed after a failed check (the SNL module is locked) leaves the stored templates as they were.</summary>
    <Fact>
    Public Sub IFICSetup_ClosedAfterAFailedCheck_KeepsTheStoredTemplates()
        ' The shared template file location is replaced by a temporary file, so the form reads and
        ' writes only that file.
        Main.IFIC_TEMPLATES = New FileInfo(Path.GetTempFileName)
        Try
            ' Seeded with a single template named "France sample", which the check below must find
            ' unchanged.
            Main.SaveToSerialization(Main.IFIC_TEMPLATES.FullName, New List(Of IFIC_Processing.IFICTemplate) From {New IFIC_Processing.IFICTemplate With {.Name = "France sample"}})
            ' Nothing is purchased here, so the form runs with the module statuses as they stand.
            Using frm As New frmIFICProcessingSetup
                frm.Initialize()
                ' The form is shown and closed straight away, with no input in between.
                frm.Show()
                frm.Close()
            End Using
            ' Read back with the program's own loader and cast to the stored list type.
            Dim lst = CType(Main.LoadFromSerialization(Main.IFIC_TEMPLATES.FullName, Nothing), List(Of IFIC_Processing.IFICTemplate))
            Assert.Equal("France sample", Assert.Single(lst).Name)
        Finally
            ' The temporary file is deleted even if the assertion fails.
            Main.IFIC_TEMPLATES.Delete()
        End Try
    End Sub

    ''' <summary>An item asked for while a worker is busy waits in the queue; once the queue has run it, asking for it again runs it again.</summary>
    <Fact>
    Public Sub IFICProcessing_AnItemRunFromTheQueue_RunsAgainWhenAskedAgain()
        Dim strSNL As String = Path.GetTempFileName
        Dim strOldSNL As String = Options.Options.SNLPartBLocation
        Dim setup As IFIC_Processing.IFICSetupData = SampleIFICSetup(strSNL)

        ' The members driven below are private instance members of the form, reached through
        ' reflection.
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim t As Type = GetType(frmIFICProcessing)
        Dim frm As New frmIFICProcessing
        ' run invokes a private method that returns a Task, pumps messages until the task
        ' completes or 60 seconds pass, then fails the test if it has not completed.
        Dim run = Sub(strMethod As String, args As Object())
                      Dim job = CType(t.GetMethod(strMethod, Flags).Invoke(frm, args), Task)
                      Dim sw As Stopwatch = Stopwatch.StartNew
                      Do Until job.IsCompleted OrElse sw.Elapsed.TotalSeconds > 60 : Application.DoEvents() : Loop
                      Assert.True(job.IsCompleted)
                  End Sub
        Try
            Dim strStatus As String = WithModule(Main.MODULE_IFIC, Function()
                                                                       ' The tab opens, lists and processes its one item.
                                                                       frm.Initialize(New frmIFICProcessing.InitObject(setup))
                                                                       ' lv is a private property, read through reflection.
                                                                       Dim lv = CType(t.GetProperty("lv", Flags).GetValue(frm), ListView)
                                                                       Dim sw As Stopwatch = Stopwatch.StartNew
                                                                       ' Waits until the list holds one processed item and
                                                                       ' ThreadIsActive reports no running worker, or 60
                                                                       ' seconds pass, so the later calls start from an
                                                                       ' idle form.
                                                                       Do
                                                                           Application.DoEvents()
                                                                       Loop Until (lv.Items.Count = 1 AndAlso CType(lv.Items(0).Tag, IFIC_Processing.ItemTag).Processed AndAlso Not CBool(t.GetMethod("ThreadIsActive", Flags).Invoke(frm, Nothing))) OrElse sw.Elapsed.TotalSeconds > 60
                                                                       Dim h As IntPtr = lv.Handle ' Mono selects an item only once the list has its handle.
                                                                       lv.Items(0).Selected = True
                                                                       ' The option value is made from its raw number
                                                                       ' through reflection because the enum type is
                                                                       ' private to the form.
                                                                       Dim asOptions As Object = [Enum].ToObject(t.GetNestedType("enumIFICOptions", Reflection.BindingFlags.NonPublic), 2)
                                                                       ' Double-clicked while a worker is busy: the item waits in the queue, which runs it once the worker is done.
                                                                       Dim fBusy = t.GetField("csPerformItemProcess", Flags)
                                                                       ' A token source in csPerformItemProcess marks a
                                                                       ' worker as busy, so the call that follows only
                                                                       ' queues the item.
                                                                       fBusy.SetValue(frm, New Threading.CancellationTokenSource)
                                                                       run("ProcessSelectedItem", {asOptions})
                                                                       ' Clearing the field marks the worker as done before
                                                                       ' RunQueue runs the waiting item.
                                                                       fBusy.SetValue(frm, Nothing)
                                                                       run("RunQueue", Nothing)
                                                                       ' Double-clicked again: it runs again.
                                                                       Dim lbl = CType(t.GetProperty("statusProgressLabel", Flags).GetValue(frm), ToolStripStatusLabel)
                                                                       ' Cleared so the text read at the end can come only
                                                                       ' from the second run.
                                                                       lbl.Text = ""
                                                                       run("ProcessSelectedItem", {asOptions})
                                                                       ' The status text is read inside the licence, before
                                                                       ' WithModule restores the module status.
                                                                       Return lbl.Text
                                                                   End Function)
            Assert.StartsWith("Completed Item processing.", strStatus)
        Finally
            frm.Dispose()
            Options.Options.SNLPartBLocation = strOldSNL
            File.Delete(strSNL)
        End Try
    End Sub

    ''' <summary>
    ''' A minimal type whose one property starts browsable and writable, so the test sees both
    ''' routines change it.
    ''' </summary>
    Private Class Shown
        <ComponentModel.Browsable(True), ComponentModel.ReadOnly(False)> Public Property Field As String
    End Class

    ''' <summary>The analysis editors hide and lock fields by type through these two routines (Mono names the attributes' fields differently).</summary>
    <Fact>
    Public Sub NoticeEditorFields_HideAndLockThroughTheirAttributes()
        Dim obj As New Shown
        ' Hiding and locking are asked for on the instance; the check reads them back through
        ' TypeDescriptor, as a property grid would.
        Coordination.Data.CommonRoutines.PropertyBrowsable(obj, "Field", False)
        Coordination.Data.CommonRoutines.PropertyReadOnly(obj, "Field", True)
        Dim pd As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(obj)("Field")
        Assert.False(pd.IsBrowsable)
        Assert.True(pd.IsReadOnly)
    End Sub

    ''' <summary>Appendix 8 Case I results for one class pair reach the 9.7 tab one by one; the pair keeps the worst (largest DeltaT).</summary>
    <Fact>
    Public Sub No9_7AffectedNetworks_KeepsTheWorstAppendix8CaseIResultOfAClassPair()
        ' Private instance members again, reached through reflection.
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Using ctrl As New ctrl9_7_AffectedNetworks
            Dim tCache As Type = GetType(ctrl9_7_AffectedNetworks).GetNestedType("ItemCache", Reflection.BindingFlags.NonPublic)
            ' An empty ItemCache made through its private constructor with the argument 0 and put
            ' in the control's current-item field, so the handler has a cache to store its results
            ' in.
            Dim cache As Object = Activator.CreateInstance(tCache, 0)
            GetType(ctrl9_7_AffectedNetworks).GetField("curItemCache", Flags).SetValue(ctrl, cache)
            ' Both sides use the same single FSS class, so every result below falls into the same
            ' class pair.
            Dim classes As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS}
            Dim results As New List(Of Coordination.Appendix8.ResultOverall_CaseI)
            For Each sngPSD As Single In {-210.0F, -200.0F, -205.0F}    ' downlink DeltaT about 72, 724 and 229 K
                ' Only iPSD differs between the three downlink results; noise stays 500.
                Dim down As New Coordination.Appendix8.ResultCaseI_Downlink With {.Result = New Coordination.Appendix8.Result With {.iPSD = sngPSD, .Noise = 500}}
                ' Each overall result is built from the downlink part alone, with Nothing in the
                ' uplink's place.
                Dim res As New Coordination.Appendix8.ResultOverall_CaseI(down, Nothing, New Coordination.Data.cNGMAData, FilingData.BeamData.typEmissionDirection.Downlink)
                Dim data As New Coordination.Appendix5.Data9_7("", False, New Frequencies, classes, classes) With {.blnType = Coordination.Appendix5.typInterference.typCausing}
                ' The private handler is invoked directly, once per result, in the order −210,
                ' −200, −205.
                GetType(ctrl9_7_AffectedNetworks).GetMethod("ap5_No9_7_AP8_CaseI_Overall", Flags).Invoke(ctrl, {Nothing, New Coordination.Appendix5.AP8ResultEventArgs(res, data)})
                results.Add(res)
            Next
            ' dictC is read from the cache by reflection; Assert.Single confirms the three results
            ' share one entry.
            Dim dictC = CType(tCache.GetField("dictC").GetValue(cache), Dictionary(Of String, ctrlAppendix8ResultByCategory.Appendix8ResultData))
            Assert.Single(dictC)
            ' Assert.Same checks identity: the entry holds the −200 result object itself, the
            ' largest ΔT, even though the −205 result came after it.
            Assert.Same(results(1), dictC.Values.First.result)
        End Using
    End Sub

    ''' <summary>The SA group analysis cuts the filing down to the asked group; a group the filing lacks gives no notice, not a crash.</summary>
    <Fact>
    Public Sub SAGroupLevel_GroupNoticeOfAGroupTheFilingLacksIsNothing()
        ' Loads SNS7_0 before the FilingData below names it.
        SampleSource()
        ' The filing is read from the sample SRS database; its first argument is left Nothing.
        Dim filing As New FilingData(Nothing, New Database.AccessDatabase(SampleSRS), "SNS7_0")
        Using ctrl As New ctrlSA_GroupLevel
            ' The control works on the notice found by ID 100001 in that filing.
            ctrl.Data = New IFIC_Processing.ItemTag With {.iNotice = filing.FindNotice(100001)}
            ' ConstructGroupNoticeData is private and takes the group ID and a cancellation token;
            ' the lambda passes back whatever it returns, Nothing included.
            Dim construct = Function(intGroupID As Integer) GetType(ctrlSA_GroupLevel).GetMethod("ConstructGroupNoticeData", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ctrl, New Object() {intGroupID, Threading.CancellationToken.None})
            Dim notice = CType(construct(1001), Coordination.Data.cNoticeData)
            ' For group 1001 the result is cut down to one beam holding one group, the one asked
            ' for.
            Assert.Equal(1001, notice.Beams.Single.Groups.Single.GroupID.Value)
            ' Group 999 is not in the filing, so the method gives Nothing instead of throwing.
            Assert.Null(construct(999))
        End Using
    End Sub

    ''' <summary>A C/I or Appendix 30B uplink result opened in its tab: each earth station belongs to its own network's satellite.</summary>
    <Fact>
    Public Sub UplinkResults_OpenedInTheirTabsKeepTheInterfererEarthStationAtTheInterferersSatellite()
        ' network builds a bare notice at the given longitude with one beam, one group, one
        ' emission and one associated earth station, and returns the group so the test can reach
        ' the rest from it.
        Dim network = Function(sngLon As Single)
                          Dim notice As New Coordination.Data.cNoticeData With {.OrbitalPosition = sngLon}
                          Dim beam As New Coordination.Data.cBeamData(sngLon)
                          Dim group As New Coordination.Data.cGroupData
                          notice.AddBeam(beam) : beam.AddGroup(group)
                          group.AddEmission(New Coordination.Data.cEmissionData)
                          group.AddAssociatedEarthStation(New Coordination.Data.cAssociatedEarthStationData)
                          Return group
                      End Function
        ' Victim network at 13E, interferer at 16E, both earth stations in Paris.
        Dim v As Coordination.Data.cGroupData = network(13), i As Coordination.Data.cGroupData = network(16)
        ' Both earth stations sit at the same point, so only the chain from each earth station up
        ' to its notice can tell their orbital locations apart.
        Dim res As New Coordination.CI.ResultUplink(v.AssociatedEarthStations(0), New PointF(2.35F, 48.85F), v.Emissions(0),
                                                    i.AssociatedEarthStations(0), New PointF(2.35F, 48.85F), i.Emissions(0), New frmCI_Uplink.InputDataHolder().assData, Nothing, Nothing, True)
        ' The tab's input holder is built from the result, as it is when a result is opened.
        Dim data As New frmCI_Uplink.InputDataHolder(res)
        ' 13 and 16 come from the victim's and the interferer's notices respectively.
        Assert.Equal(13.0F, data.vES.OrbitalLocation)
        Assert.Equal(16.0F, data.iES.OrbitalLocation)
        ' The Appendix 30B Annex 4 uplink tab opens its results the same way.
        Dim ap30b As New frmAppendix30B_A4_Uplink.InputDataHolder(New Coordination.Appendix30B_Annex4.ResultUplink(v.AssociatedEarthStations(0), New PointF(2.35F, 48.85F), v.Emissions(0),
                                                                  i.AssociatedEarthStations(0), New PointF(2.35F, 48.85F), i.Emissions(0), New frmAppendix30B_A4_Uplink.InputDataHolder().assData, Nothing))
        Assert.Equal(13.0F, ap30b.vES.OrbitalLocation)
        Assert.Equal(16.0F, ap30b.iES.OrbitalLocation)
    End Sub

    <Fact>
    Public Sub CIUplinkAndDownlinkReports_FullKeysHoldTheUnroundedPowersDensitiesAndGains()
        ' The values carry more decimals than the reports round to, so full and rounded keys
        ' differ.
        Dim res As New Coordination.CI.Result With {
            .vPower = 10.12345F, .vPSD = -50.98765F, .vTransmitGain = 30.55555F, .vReceiveGain = 40, .vFSL = 200, .vNoise = 200, .vNecessaryBandwidth = 36000,
            .iPower = 7.77777F, .iPSD = -55.4321F, .iTransmitGain = 25.12345F, .iReceiveGain = 20, .iFSL = 200, .iNecessaryBandwidth = 36000}
        ' The same result goes through the uplink and the downlink report classes, each gResult
        ' with its own second argument, 6000 and 3800.
        For Each vars As Dictionary(Of String, String) In {New frmCI_Uplink.gResult(res, 6000).ReportVariables(), New frmCI_Downlink.gResult(res, 3800).ReportVariables()}
            ' FULL keys must equal the Single's own default ToString in the current culture, with
            ' no rounding.
            Assert.Equal(10.12345F.ToString, vars("VPOWERFULL"))
            ' The parentheses make ToString apply to the negative number instead of the minus
            ' applying to a string.
            Assert.Equal((-50.98765F).ToString, vars("VPSDFULL"))
            Assert.Equal(30.55555F.ToString, vars("VTRANSMITGAINFULL"))
            Assert.Equal(7.77777F.ToString, vars("IPOWERFULL"))
            Assert.Equal((-55.4321F).ToString, vars("IPSDFULL"))
            Assert.Equal(25.12345F.ToString, vars("ITRANSMITGAINFULL"))
        Next
    End Sub

    <Fact>
    Public Sub CIUplink_InterfererEarthStationWithoutAntenna_GivesAnErrorMessage()
        ' The holder gets just enough inputs that the interferer earth station's missing antenna
        ' is the reported reason the calculation stops.
        Dim obj As New frmCI_Uplink.InputDataHolder
        obj.vData.Freq_Value = 6000
        obj.vData.Notice.OrbitalPosition_Value = 0
        obj.iData.Notice.OrbitalPosition_Value = 10
        obj.vData.Beam.Gain_Value = 30
        obj.vData.Group.Noise_Value = 500
        ' The interferer earth station's antenna is removed.
        obj.iData.ES.CoAntenna = Nothing
        Dim strError As String = ""
        ' ConstructResult returns Nothing and reports the reason through strError instead of
        ' throwing.
        Assert.Null(frmCI_Uplink.ConstructResult(obj, strError))
        Assert.Equal("Interferer Earth Station antenna is not defined.", strError)
        ' Reset so the next message comes from the next call alone.
        strError = ""
        ' The per-point builder, over one interferer point, returns an empty list with the same
        ' message.
        Assert.Empty(frmCI_Uplink.ConstructResults_InterfererES(obj, New List(Of PointF) From {New PointF(5, 0)}, strError, Nothing, Threading.CancellationToken.None))
        Assert.Equal("Interferer Earth Station antenna is not defined.", strError)
    End Sub

    <Fact>
    Public Sub CIBidirectionalReport_FullKeysHoldTheUnroundedPowersDensitiesAndGains()
        Dim res As New Coordination.CI.Result With {
            .vPower = 10.12345F, .vPSD = -50.98765F, .vTransmitGain = 30.55555F, .vReceiveGain = 40, .vFSL = 200, .vNoise = 200, .vNecessaryBandwidth = 36000,
            .iPower = 7.77777F, .iPSD = -55.4321F, .iTransmitGain = 25.12345F, .iReceiveGain = 20, .iFSL = 200, .iNecessaryBandwidth = 36000}
        ' The bidirectional report class is checked the same way as the uplink and downlink ones
        ' above.
        Dim vars As Dictionary(Of String, String) = New frmCI_Bi.gResult(res, 3800).ReportVariables()
        Assert.Equal(10.12345F.ToString, vars("VPOWERFULL"))
        Assert.Equal((-50.98765F).ToString, vars("VPSDFULL"))
        Assert.Equal(30.55555F.ToString, vars("VTRANSMITGAINFULL"))
        Assert.Equal(7.77777F.ToString, vars("IPOWERFULL"))
        Assert.Equal((-55.4321F).ToString, vars("IPSDFULL"))
        Assert.Equal(25.12345F.ToString, vars("ITRANSMITGAINFULL"))
        ' The plain IPOWER key is rounded to two decimals: 7.77777 gives 7.78.
        Assert.Equal(Math.Round(7.77777F, 2).ToString, vars("IPOWER"))
    End Sub
End Class
