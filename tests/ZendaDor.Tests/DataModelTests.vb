Imports System.Reflection
Imports ZendaDor
Imports ZendaDor.IFIC_Processing

''' <summary>
''' The filing data model and the IFIC processing types: an IFIC template saved and read
''' back the way the IFIC processing setup keeps its template list, and the rules of the filing
''' data the analyses rest on.
''' </summary>
Public Class DataModelTests

    Private Shared Function Template(ByVal strDatabase As String) As IFICTemplate
        Dim dt As New System.Data.DataTable
        ' Only the two columns that AdminInformation is built from are added; Rows.Add both
        ' creates the row and returns it, so the row can go straight into the constructor.
        dt.Columns.Add("adm") : dt.Columns.Add("adm_name_e")
        Dim t As New IFICTemplate With {.Name = "Home networks"}
        t.Admin = New AdminInformation(dt.Rows.Add("F", "France"))
        t.SatelliteOrganisation = New SatelliteOrganisationInformation(New Dictionary(Of String, Object) From {{"adm", "F"}, {"ntwk_org", "EUT"}})
        t.OperatingAgency = New OperatingAgencyInformation(New Dictionary(Of String, Object) From {{"adm", "F"}, {"op_agcy", 12}})
        t.lstCountry.Add(New CountryInformation(New Dictionary(Of String, Object) From {{"ctry", "F"}, {"ctry_name_e", "France"}}))
        t.lstCountry.Add(New CountryInformation(New Dictionary(Of String, Object) From {{"ctry", "GUF"}, {"ctry_name_e", "French Guiana"}}))
        ' The database entry takes the path the caller gives. A path that exists makes the
        ' template valid; the test later deletes that file to see Valid turn False.
        t.lstData.Add(New DatabaseData("SNS7_0", strDatabase, Nothing))
        ' The option is stored as False so the reload can show that the stored value is read back
        ' rather than recomputed.
        t.Options("ap30ba6a.itu") = False
        Return t
    End Function

    <Fact>
    Public Sub IFICTemplate_SavedAndReloadedByTheSetupKeepsWhatTheProcessingReads()
        ' Each run gets its own GUID-named folder, so template and database files from other runs
        ' cannot mix in; Finally deletes it with everything inside.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ific_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' Main.IFIC_TEMPLATES is shared state read by the setup form. The old value is kept here
        ' and restored in Finally, so later tests see it unchanged even when an assertion fails.
        Dim oldTemplates As FileInfo = Main.IFIC_TEMPLATES
        Try
            Dim strDatabase As String = Path.Combine(dir, "home.mdb")
            ' A one-byte file is enough for the database entry to point at an existing path; the
            ' file's content is never read as a database here.
            File.WriteAllBytes(strDatabase, New Byte() {0})
            Dim original As IFICTemplate = Template(strDatabase)
            ' The templates path must be set before the save, because RetrieveIFICTemplates reads
            ' from this same Main.IFIC_TEMPLATES location.
            Main.IFIC_TEMPLATES = New FileInfo(Path.Combine(dir, "templates.bin"))

            ' Written as frmIFICProcessingSetup.SaveIFICTemplates writes the tree, read back by its
            ' RetrieveIFICTemplates.
            Main.SaveToSerialization(Main.IFIC_TEMPLATES.FullName, New List(Of IFICTemplate) From {original})
            Dim lst As List(Of IFICTemplate)
            Using frm As New frmIFICProcessingSetup
                ' RetrieveIFICTemplates is a non-public instance method, so it is reached by
                ' reflection on a live form; the Object result is cast back to the list type that
                ' was saved.
                lst = CType(GetType(frmIFICProcessingSetup).GetMethod("RetrieveIFICTemplates", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing), List(Of IFICTemplate))
            End Using

            Assert.Equal(1, lst.Count)
            Dim reloaded As IFICTemplate = lst(0)
            Assert.Equal(original.Key, reloaded.Key)                ' the setup reselects the last template by Key
            Assert.Equal("Home networks", reloaded.ToString)
            ' Valid holds here because the administration is set and the database file still
            ' exists.
            Assert.True(reloaded.Valid)
            Assert.Equal("F", reloaded.Admin.Name)
            Assert.Equal("EUT", reloaded.SatelliteOrganisation.Name)
            ' ToInteger returns a nullable value, hence .Value; the operating agency was built
            ' from the integer 12.
            Assert.Equal(12, reloaded.OperatingAgency.ToInteger.Value)
            ' CountryList gives the country codes in the order the countries were added.
            Assert.Equal(New List(Of String) From {"F", "GUF"}, reloaded.CountryList)
            Assert.Contains(original.lstCountry(1), reloaded.lstCountry) ' the template form rechecks territories by equality
            Assert.False(reloaded.Options("ap30ba6a.itu"))
            Assert.Equal("SNS7_0", reloaded.lstData(0).SchemaKey)
            ' The reloaded template must build the same criteria SQL as the original, so the
            ' search the processing runs does not change after a reload. The Contains checks show
            ' that the administration, organisation and operating agency each reach a column of
            ' their own table.
            Dim strSQL As String = reloaded.ToCriteria.ToSQL
            Assert.Equal(original.ToCriteria.ToSQL, strSQL)
            Assert.Contains("[com_el].[adm]", strSQL)
            Assert.Contains("[com_el].[ntwk_org]", strSQL)
            Assert.Contains("[grp].[op_agcy]", strSQL)

            ' A template whose database has gone is no longer valid, and one with no administration
            ' never is.
            File.Delete(strDatabase)
            ' The same object that was valid a moment ago is now invalid, so Valid looks at the
            ' file on each call instead of keeping a result from the load.
            Assert.False(reloaded.Valid)
            ' The path passed here is the templates file, which does exist, so only the missing
            ' administration can make this template invalid.
            Dim noAdmin As IFICTemplate = Template(Path.Combine(dir, "templates.bin"))
            noAdmin.Admin = Nothing
            Assert.False(noAdmin.Valid)
        Finally
            Main.IFIC_TEMPLATES = oldTemplates
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Frequencies_MergeAndConvertBetweenUnits()
        ' Filing frequencies are read in MHz; the set merges overlaps and reports in any unit.
        Dim freqs As New Frequencies(New List(Of Frequency) From {
                                         New Frequency("12500", "12750", Frequency.enumType.MHz),
                                         New Frequency("10700", "11700", Frequency.enumType.MHz),
                                         New Frequency("11450", "12000", Frequency.enumType.MHz)}, True, 0)
        Assert.Equal(2, freqs.Data.Count)                          ' 10.7-12.0 and 12.5-12.75 GHz
        ' The same merged set reports its lower edge as 10700 in MHz or 10.7 in GHz, and its upper
        ' edge as 12,750,000,000 in Hz.
        Assert.Equal(10700D, freqs.Minimum(Frequency.enumType.MHz))
        Assert.Equal(10.7D, freqs.Minimum(Frequency.enumType.GHz))
        Assert.Equal(12750000000D, freqs.Maximum(Frequency.enumType.Hz))
        ' Bandwidth adds up the merged ranges: 10.7-12.0 GHz is 1300 MHz and 12.5-12.75 GHz is 250
        ' MHz, so 1550 MHz in all, or 1,550,000 kHz.
        Assert.Equal(1550000D, freqs.Bandwidth(Frequency.enumType.kHz))
        ' The band is given in Hz. Intersecting 11.7-12.6 GHz with the set leaves 11.7-12.0 (300
        ' MHz) and 12.5-12.6 (100 MHz), 400 MHz in total.
        Dim overlap As Frequencies = freqs.Intersect(New Frequency(11700000000L, 12600000000L))
        Assert.Equal(400D, overlap.Bandwidth(Frequency.enumType.MHz))
    End Sub

    <Fact>
    Public Sub NoticeCopy_ReparentsItsBeamsGroupsAndStraps()
        Dim notice As New Coordination.Data.cNoticeData
        Dim beam As New Coordination.Data.cBeamData With {.Name = "DOWN1"}
        notice.AddBeam(beam)
        beam.AddGroup(New Coordination.Data.cGroupData)
        notice.AddStrap(New Coordination.Data.cStrapData With {.FreqUp = 14250, .FreqDown = 11450})

        ' The checks after Clone show that the copy holds new beam objects, that every child's
        ' Parent points into the copy, and that the original strap keeps its original parent.
        Dim copy As Coordination.Data.cNoticeData = notice.Clone()

        Assert.Equal("DOWN1", copy.Beams(0).Name)
        Assert.NotSame(beam, copy.Beams(0))
        Assert.Same(copy, copy.Beams(0).Parent)
        Assert.Same(copy.Beams(0), copy.Beams(0).Groups(0).Parent)  ' a group finds its beam, and so its notice
        ' FreqDown is nullable; the strap's downlink value of 11450 is carried into the copy.
        Assert.Equal(11450.0F, copy.Straps(0).FreqDown.Value)
        Assert.Same(copy, copy.Straps(0).Parent)
        Assert.Same(notice, notice.Straps(0).Parent)
    End Sub

    <Fact>
    Public Sub Filters_AfterOneEmptiesTheVictimTheNextSkipsIt()
        ' The first filter drops the only (downlink) beam, so the victim comes back as Nothing.
        Dim v As New Coordination.Data.cNoticeData, i As New Coordination.Data.cNoticeData
        v.AddBeam(New Coordination.Data.cBeamData)
        ' The scope keeps only uplink beams, so the victim's one beam is dropped by the first
        ' filter.
        Dim uplinkOnly As New Scope.ScopeList From {New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Uplink)}
        Dim lst As New Filters From {New Filter With {.objDataSource = enumDataSource.Victim, .objScope = uplinkOnly},
                                     New Filter With {.objDataSource = enumDataSource.Victim, .objScope = New Scope.ScopeList}}
        ' Apply must take the notices by reference, since v comes back as Nothing. The second
        ' filter, whose scope is empty, then has to skip a victim that is already Nothing.
        lst.Apply(v, i)
        Assert.Null(v)
    End Sub

    <Fact>
    Public Sub Filter_WithoutAScope_FiltersAsTheEmptyAllScope()
        ' Its list row shows "(all)"; like the empty scope it drops a beam that has no groups.
        Dim v As New Coordination.Data.cNoticeData
        v.AddBeam(New Coordination.Data.cBeamData)
        ' VB needs Call to begin a statement with New. ApplyVictim sets the variable it is given
        ' to Nothing once the notice's only beam is gone.
        Call New Filter With {.objDataSource = enumDataSource.Victim}.ApplyVictim(v)
        Assert.Null(v)
    End Sub

    <Fact>
    Public Sub Filter_SplittingAGroupAtTheBandEdge_KeepsOnlyItsInScopeEmissionsAndEarthStations()
        ' The upper transponder lies outside the filter's band, so the kept copy holds the lower one.
        Dim v As New Coordination.Data.cNoticeData, beam As New Coordination.Data.cBeamData, grp As New Coordination.Data.cGroupData
        v.AddBeam(beam) : beam.AddGroup(grp)
        ' One range lies inside the filter band below and one lies outside it, so the group must
        ' be split at the band edge.
        grp.Freq = New Frequencies(New List(Of Frequency) From {New Frequency("10700", "10800"), New Frequency("12500", "12600")}, False)
        ' Two of the three emissions share a name, so the result can show that both matching
        ' duplicates are kept rather than merged into one.
        For Each strName In {"2M00G7W", "1M00G7W", "1M00G7W"}
            grp.AddEmission(New Coordination.Data.cEmissionData With {.Name = strName})
        Next
        grp.AddAssociatedEarthStation(New Coordination.Data.cAssociatedEarthStationData With {.Name = "OUT"})
        grp.AddAssociatedEarthStation(New Coordination.Data.cAssociatedEarthStationData With {.Name = "IN"})
        Dim band As New Frequencies(New List(Of Frequency) From {New Frequency("10700", "11700")}, False)
        ' Three scope items apply together: the frequency range, one emission name and one earth
        ' station name. A kept group must meet all of them.
        Call New Filter With {.objDataSource = enumDataSource.Victim, .objScope = New Scope.ScopeList From {New Scope.ScopeFrequencyRange(band), New Scope.ScopeEmissionName("1M00G7W"), New Scope.ScopeAssociatedEarthStationName("IN")}}.ApplyVictim(v)
        Dim kept As Coordination.Data.cGroupData = v.Beams(0).Groups.Single
        Assert.Equal({"1M00G7W", "1M00G7W"}, kept.Emissions.Select(Function(e) e.Name))
        Assert.Equal({"IN"}, kept.AssociatedEarthStations.Select(Function(e) e.Name))
        ' A maximum of 10800 MHz shows that the 12500-12600 range was cut off with the out-of-band
        ' part of the group.
        Assert.Equal(10800D, kept.Freq.Maximum(Frequency.enumType.MHz))
    End Sub

    <Fact>
    Public Sub EarthStationCopy_KeepsItsOwnLocationRows()
        ' An input snapshot clones the earth station; the grid then edits the Longitude row of the
        ' live one.
        Dim es As New Coordination.Data.gAssociatedEarthStationData(New Coordination.Data.cAssociatedEarthStationData With {.Location = New PointF(10.5F, 45.25F)})
        Dim copy As Coordination.Data.gAssociatedEarthStationData = es.Clone()
        ' Longitude is a text row on Location. Editing it on the live object must not reach the
        ' copy, so the copy owns separate Location rows.
        es.Location.Longitude = "12"
        ' The expected text comes from Single.ToString, so the comparison uses the current
        ' culture's decimal separator, as the stored row does.
        Assert.Equal(10.5F.ToString, copy.Location.Longitude)
        Assert.Equal("12", es.Location.Longitude)
    End Sub

    <Fact>
    Public Sub Findings_WithAndWithoutADate_CompareUnequalBothWays()
        ' Both findings have the same type and provision; only one of them has a date.
        Dim dated As New Coordination.Data.cFindingData With {.FindingType = "F", .Provision = "9.7", .FindingDate = New Date(2020, 3, 1)}
        Dim undated As New Coordination.Data.cFindingData With {.FindingType = "F", .Provision = "9.7"}
        ' Both directions are checked, so a missing date on either side must make the findings
        ' unequal.
        Assert.False(dated.IsEqualTo(undated))
        Assert.False(undated.IsEqualTo(dated))
        ' The copy constructor carries the date across, so a copy of a dated finding compares
        ' equal to its source.
        Assert.True(dated.IsEqualTo(New Coordination.Data.cFindingData(dated)))
    End Sub

    <Fact>
    Public Sub NoticeDialog_RechecksTheAdministrationAndOrbitalLocationAsTheyAreTyped()
        Using dlg As New frmAddNotice
            ' The dialog starts from a complete notice, so OK is enabled before any edit; each
            ' later Text change must recheck all fields.
            dlg.Initialize(New List(Of Integer) From {1}, New BeamDataObjects.bNoticeData(2, "F", "HOME-SAT", "C", 13))
            ' Controls.Find with True also searches nested containers, and (0) takes the first
            ' control with that name.
            Dim field = Function(strName As String) dlg.Controls.Find(strName, True)(0)
            Dim btnOK As Control = field("btnOK")
            Assert.True(btnOK.Enabled)

            ' Administration codes are at most three characters.
            field("cmbAdmin").Text = "FRAN"
            ' Four characters disable OK, and going back to one character enables it again, so the
            ' check runs on every change of the text.
            Assert.False(btnOK.Enabled)
            field("cmbAdmin").Text = "F"
            Assert.True(btnOK.Enabled)

            ' A position too large for a Single is refused like any other unreadable one.
            field("txtOrbitalLocation").Text = "1E+40"
            ' 1E+40 parses as a Double but is above the largest Single (about 3.4E+38), so it is
            ' refused in the same way as text that is not a number.
            Assert.False(btnOK.Enabled)
            field("txtOrbitalLocation").Text = "13"
            Assert.True(btnOK.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NumberDialogs_RefuseAValueTooLargeToHoldInsteadOfThrowing()
        Using dlg As New frmSA
            ' OK starts enabled with the data given, so the change to the number field alone is
            ' what disables it below.
            dlg.Initialize(New List(Of String) From {"1"}, New ITUAPI.GIMS.ServiceArea_Data With {.Name = "SA", .Number = "2"}, "Add Service Area")
            Dim btnOK As Control = dlg.Controls.Find("btnOK", True)(0)
            Assert.True(btnOK.Enabled)
            ' An eleven-digit number must disable OK; the text change must not raise an exception.
            dlg.Controls.Find("txtNumber", True)(0).Text = "99999999999"
            Assert.False(btnOK.Enabled)
        End Using
        ' A band's frequencies are kept in whole Hz in a Long; 1E+20 MHz does not fit.
        Using dlg As New frmInputFrequencyBand
            ' The band is given in Hz (3.4 to 4.2 GHz), while the text fields take MHz, as the
            ' later "4200" shows.
            dlg.Initialize("Band", New FrequencyBands.Band("C", 3400000000, 4200000000))
            Dim field = Function(strName As String) dlg.Controls.Find(strName, True)(0)
            Assert.True(field("btnOK").Enabled)
            ' 1E+20 MHz is 1E+26 Hz, far above Long.MaxValue (about 9.2E+18).
            field("txtStopFreq").Text = "1E+20"
            Assert.False(field("btnOK").Enabled)
            ' The stop frequency is set back first, so the next failure can only come from the
            ' start field.
            field("txtStopFreq").Text = "4200"
            field("txtStartFreq").Text = "1E+20"
            Assert.False(field("btnOK").Enabled)
        End Using
        ' A position too large for a Single.
        Using dlg As New frmSatellitePosition
            dlg.Initialize(13)
            Dim txtPos As Control = dlg.Controls.Find("txtPos", True)(0)
            txtPos.Text = "1E+40"
            Assert.False(dlg.Controls.Find("btnOK", True)(0).Enabled)
        End Using
    End Sub

End Class
