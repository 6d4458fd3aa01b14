Imports System.Data
Imports System.Threading
Imports System.Threading.Tasks
Imports ZendaDor

''' <summary>
''' The Options > Browse web updates (SNL Part-B, Part-C, Bringing into Use, Suspension, Resolution 40 and
''' UCS) against the stand-in web server (stubs/WebServer) on a free loopback port, serving Data\web.
''' </summary>
Public Class WebUpdateTests

    ''' <summary>
    ''' The path is resolved against the test assembly's base directory, not the current directory,
    ''' so it does not depend on where the runner starts.
    ''' </summary>
    Private Shared ReadOnly WEB_DATA As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "web")

    ''' <summary>Starts the server on the folder and points the ITU and UCS addresses at it.</summary>
    Private Shared Function StartStandIn(strFolder As String) As WebServer.Server
        ' With a page size of 2, any result longer than two rows is served over several pages,
        ' which makes the updates follow the paging. The file site serves the folder's files as
        ' they are. Add returns the server, so the calls chain.
        Dim objServer As New WebServer.Server(WebServer.Server.FreePort())
        objServer.Add(New WebServer.ItuSite(strFolder) With {.PageSize = 2}).Add(New WebServer.FileSite(strFolder))
        objServer.Start()
        ' Both addresses point at the same server, and PATH_USER moves to the temp path. These are
        ' shared statics that each call overwrites.
        Options.Options.ITUAddress = objServer.Address
        Options.Options.UCSAddress = objServer.Address
        Main.PATH_USER = New DirectoryInfo(Path.GetTempPath())
        Return objServer
    End Function

    ''' <summary>
    ''' Only a path is built and the file is not created. The GUID keeps two files of the same kind
    ''' apart, as with the two snlb-temp files in the Part-B test.
    ''' </summary>
    Private Shared Function TempFile(strName As String) As FileInfo
        Return New FileInfo(Path.Combine(Path.GetTempPath(), strName & "-" & Guid.NewGuid().ToString("N") & ".mdb"))
    End Function

    ''' <summary>
    ''' Each query opens the file afresh through a new AccessDatabase.
    ''' </summary>
    Private Shared Function Query(objFile As FileInfo, strSQL As String) As DataTable
        Return New Database.AccessDatabase(objFile.FullName).PerformQuery(strSQL)
    End Function

    Private Shared Sub Delete(ParamArray aobjFiles As FileInfo())
        For Each objFile In aobjFiles
            ' Refresh is needed because the FileInfo was made before the update created the file.
            ' A name whose file was never created is skipped.
            objFile.Refresh()
            If objFile.Exists Then objFile.Delete()
        Next
    End Sub

    ''' <summary>Keeps the progress messages as they are reported.</summary>
    Private Class Messages
        Implements IProgress(Of Database.UpdateDatabaseProgress)
        ''' <summary>
        ''' The list is written from Report and read by the test, and the lock guards it if Report
        ''' is called from another thread.
        ''' </summary>
        Public ReadOnly lstMessages As New List(Of String)
        ''' <summary>
        ''' Progress(Of T) posts its handler to a captured context or to the thread pool. This
        ''' Report instead records the message at once, so every message is already in the list when
        ''' UpdateDatabase returns.
        ''' </summary>
        Public Sub Report(value As Database.UpdateDatabaseProgress) Implements IProgress(Of Database.UpdateDatabaseProgress).Report
            SyncLock lstMessages
                lstMessages.Add(value.strMessage)
            End SyncLock
        End Sub
    End Class

    <Fact>
    Public Sub ListUpdates_FillTheirDatabasesFromTheServedLists()
        Using objServer = StartStandIn(WEB_DATA)
            Dim p As New Progress(Of Database.UpdateDatabaseProgress)
            Dim fiBIU = TempFile("biu"), fiSus = TempFile("sus"), fiRes40 = TempFile("res40"), fiUCS = TempFile("ucs")
            Try
                ' Bringing into use: the unplanned list and the plan list, matched by their headers.
                Assert.Equal(5, Task.Run(Function() New Database.SNLBringingIntoUse().Update(fiBIU, p, CancellationToken.None)).Result)
                Dim dt = Query(fiBIU, "SELECT * FROM biu ORDER BY ntc_id")
                ' Row 1 has no orbital longitude stored, and its date field comes back as a Date.
                Assert.True(IsDBNull(dt.Rows(1)("long_nom")))
                Assert.Equal("Main", dt.Rows(1)("type"))
                Assert.Equal(New Date(2021, 9, 15), dt.Rows(1)("d_biu"))
                ' Row 2 comes from the plan list: its type, its publication, and a link carrying
                ' both ntc_id and plan_id.
                Assert.Equal("Plan Pending", dt.Rows(2)("type"))
                Assert.Equal("AP30/E/44", dt.Rows(2)("publication"))
                Assert.EndsWith("ntc_id=119520104&plan_id=plan", CStr(dt.Rows(2)("sns_link")))

                ' Suspension: columns by position, dates day.month.year.
                Assert.Equal(2, Task.Run(Function() New Database.SNLSuspension().Update(fiSus, p, CancellationToken.None)).Result)
                dt = Query(fiSus, "SELECT * FROM suspension ORDER BY ntc_id")
                ' Read month first, a day of 30 would be no valid month, so reading the day first
                ' is what lets this row load.
                Assert.Equal(New Date(2022, 6, 30), dt.Rows(1)("d_resumption"))
                ' The provision stays text, so "11.49" keeps its form instead of becoming a
                ' number.
                Assert.Equal("11.49", dt.Rows(1)("provision"))

                ' Resolution 40: "adm/org" in one column, and a previous name holding a comma.
                Assert.Equal(2, Task.Run(Function() New Database.SNLRes40().Update(fiRes40, p, CancellationToken.None)).Result)
                ' Only one of the two rows is a relocation.
                dt = Query(fiRes40, "SELECT * FROM res40 WHERE relocation = True")
                Assert.Equal(1, dt.Rows.Count)
                ' Only the organisation part of the "adm/org" column lands in ntwk_org.
                Assert.Equal("EUT", dt.Rows(0)("ntwk_org"))
                ' The comma inside the previous name survives, so the line is not split at every
                ' comma.
                Assert.Equal("ZEN-SAT-10E, LOT 2", dt.Rows(0)("sat_name_prev"))
                Assert.Equal(New Date(2021, 3, 1), dt.Rows(0)("d_relocated"))

                ' UCS: tab separated lines; the short line is dropped, sources from column 30 on.
                Assert.Equal(2, Task.Run(Function() New Database.UCS().Update(fiUCS, p, CancellationToken.None)).Result)
                ' Row 0 shows the perigee read as a number and the launch date read as a Date.
                dt = Query(fiUCS, "SELECT * FROM data ORDER BY id")
                Assert.Equal(35776.0, dt.Rows(0)("perigee"))
                Assert.Equal(New Date(2020, 6, 1), dt.Rows(0)("d_launch"))
                Assert.Equal("CelesTrak", dt.Rows(1)("s_orbdata"))
                ' Source columns become rows of their own in the source table, keyed by satellite
                ' id and id_s. Three rows come from the two satellites, and the last of them
                ' belongs to id 2.
                dt = Query(fiUCS, "SELECT id, id_s, data FROM source ORDER BY id, id_s")
                Assert.Equal(3, dt.Rows.Count)
                Assert.Equal(2, dt.Rows(2)("id"))
                Assert.Equal(1, dt.Rows(2)("id_s"))
            Finally
                Delete(fiBIU, fiSus, fiRes40, fiUCS)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PartC_ReadsEachPublicationAndSkipsRedirectedNumbers()
        Using objServer = StartStandIn(WEB_DATA)
            Dim fiC = TempFile("snlc")
            Try
                ' Numbers 2 and 3 redirect; the scan goes on to the limit and keeps publication 4.
                Assert.Equal(2, Task.Run(Function() New Database.SNLPartC().UpdateDatabase(New Progress(Of Database.UpdateDatabaseProgress), New CancellationTokenSource, fiC)).Result)
                Dim dt = Query(fiC, "SELECT * FROM publication ORDER BY id")
                ' The first publication shows a longitude read as a number, region text kept with
                ' its ampersand, and a day-first date.
                Assert.Equal(7.0, dt.Rows(0)("long_nom"))
                Assert.Equal("1 & 2", dt.Rows(0)("region"))
                Assert.Equal(New Date(2020, 3, 17), dt.Rows(0)("d_wic"))
                ' Row 1 is publication 4, whose url ends with its number.
                Assert.Equal(-5.18, dt.Rows(1)("longitude"))
                Assert.EndsWith("DisplayPublication/4", CStr(dt.Rows(1)("url")))
                dt = Query(fiC, "SELECT * FROM files ORDER BY id")
                Assert.Equal(2, dt.Rows.Count)
                ' The file URL is stored absolute, as the page gives it.
                Assert.Equal("http://www.itu.int/ITU-R/space/asreceived/Documents/G_HILLTOP-ES.pdf", dt.Rows(1)("url"))
                ' Each files row points to its publication through pub_id, which is checked here
                ' by matching the station name.
                Assert.Equal(dt.Rows(1)("pub_id"), Query(fiC, "SELECT id FROM publication WHERE stn_name = 'HILLTOP-ES'").Rows(0)("id"))
                dt = Query(fiC, "SELECT * FROM freq ORDER BY freq_min")
                Assert.Equal(2, dt.Rows.Count)
                ' Ordered by lower edge, row 1 is the receiving band, whose upper edge is 14500.
                Assert.Equal("R", dt.Rows(1)("emi_rcp"))
                Assert.Equal(14500.0, dt.Rows(1)("freq_max"))
            Finally
                Delete(fiC)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' As Options > Browse runs it: UpdateDatabase into a temporary file that is then copied over the
    ''' database; a second run finds no new IFIC and keeps the rows.
    ''' </summary>
    <Fact>
    Public Sub PartB_UpdateDatabaseAddsTheIFICsAfterTheReferenceThenOnlyNewOnes()
        Using objServer = StartStandIn(WEB_DATA)
            ' Three separate files: the reference database and one temporary file for each run.
            Dim fiReference = TempFile("snl-fin"), fiTemp = TempFile("snlb-temp"), fiTemp2 = TempFile("snlb-temp")
            ' objPath is the database that the form would copy the temporary file over.
            Dim objB As New Database.SNLPartB() With {.objPath = TempFile("snlb")}
            Try
                ' The minimal reference database holds one publication with WIC 2989. The update
                ' starts after that number, hence 2990.
                Dim objRef As New Database.AccessDatabase(fiReference.FullName)
                objRef.Create()
                objRef.PerformNonQuery("CREATE TABLE publication (wic_no Integer)")
                objRef.PerformNonQuery("INSERT INTO publication (wic_no) VALUES (2989)")
                ' SNLPartBLocation is a shared option, so it is cleared in Finally to keep later
                ' tests from reading a deleted file.
                Options.Options.SNLPartBLocation = fiReference.FullName

                Dim p As New Messages
                ' The tuple holds the first IFIC tried and the last one added: 2990 and 2992 here.
                Dim tpl = Task.Run(Function() objB.UpdateDatabase(p, New CancellationTokenSource, fiTemp)).Result
                Assert.Equal(Tuple.Create(2990, 2992), tpl)
                ' The temporary file is copied over objPath with overwrite, as the form does, and
                ' Exists then reports the copy.
                fiTemp.CopyTo(objB.objPath.FullName, True)
                Assert.True(objB.Exists) ' as the form then sets its button's caption

                Dim dt = Query(objB.objPath, "SELECT * FROM publication ORDER BY ntc_id")
                ' Five rows come from IFICs 2990 to 2992, with 2990 split over two pages because
                ' of the page size of 2.
                Assert.Equal(5, dt.Rows.Count) ' IFIC 2990 takes two pages
                Assert.Equal(119520055, dt.Rows(1)("tgt_ntc_id"))
                Assert.Equal("C", dt.Rows(1)("ntf_rsn"))
                ' f_plan holds -1, the value Access stores for True, as a 16-bit number.
                Assert.Equal(CShort(-1), dt.Rows(2)("f_plan"))
                Assert.Equal("B", dt.Rows(2)("ntf_rsn"))
                ' pdf_path takes three forms: a relative path under the IFIC and plan folders, an
                ' absolute PDF URL, and a removal-details link.
                Assert.Equal("2991\AP30\AP30E0044.pdf", dt.Rows(2)("pdf_path"))
                Assert.Equal("https://www.itu.int/sns/pdf/apib0007.pdf", dt.Rows(3)("pdf_path"))
                Assert.EndsWith("removal_details.sh?ntc_id=119520106", CStr(dt.Rows(4)("pdf_path")))
                Assert.Equal(New Date(2020, 4, 14), dt.Rows(4)("d_wic"))
                ' Messages records each report synchronously, so the message for IFIC 2992 is
                ' already present.
                Assert.Contains("Adding IFIC 2992 data to SNL Part-B database...", p.lstMessages)

                ' This run uses a new temporary file and starts after 2992 rather than after the
                ' reference's 2989. The first IFIC tried is therefore 2993 while the last added
                ' stays 2992, a start above the end meaning nothing new. The five rows are still
                ' in the new file.
                tpl = Task.Run(Function() objB.UpdateDatabase(p, New CancellationTokenSource, fiTemp2)).Result
                Assert.Equal(Tuple.Create(2993, 2992), tpl)
                Assert.Equal(5, Query(fiTemp2, "SELECT * FROM publication").Rows.Count)
            Finally
                Options.Options.SNLPartBLocation = ""
                Delete(fiReference, fiTemp, fiTemp2, objB.objPath)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UnexpectedOrMissingPages_GiveTheErrorsTheirCodesReport()
        ' The unexpected folder serves pages that differ from what the readers expect, or leaves
        ' pages out.
        Using objServer = StartStandIn(Path.Combine(WEB_DATA, "unexpected"))
            Dim fiB = TempFile("snlb"), fiSus = TempFile("sus")
            Dim p As New Progress(Of Database.UpdateDatabaseProgress)
            Try
                ' A results page without its table: "unable to correctly read data" (4).
                Dim ex = Assert.Throws(Of AggregateException)(Function() Task.Run(Function() New Database.SNLPartB().Update(TempFile("none"), TempFile("none"), fiB, p, CancellationToken.None)).Result)
                Dim objError = Assert.IsType(Of ErrorHandling.HandledError)(ex.InnerException)
                Assert.Equal(4, objError.intCode)
                Assert.Contains("IFIC 2987", objError.strMessage)

                ' A list the site does not serve: "URL could not be found" (1).
                ex = Assert.Throws(Of AggregateException)(Function() Task.Run(Function() New Database.SNLSuspension().Update(fiSus, p, CancellationToken.None)).Result)
                ' The suspension list is missing from this folder, so the server answers not found
                ' and the error carries URLNotAvailable.
                Assert.Equal(ErrorHandling.HandledError.ErrorType.URLNotAvailable, Assert.IsType(Of ErrorHandling.HandledError)(ex.InnerException).intCode)
            Finally
                Delete(fiB, fiSus)
            End Try
        End Using
    End Sub

    ''' <summary>Holds each request until released (at most 5 s), then answers 404.</summary>
    Private Class HeldSite
        Implements WebServer.ISite
        ''' <summary>
        ''' gate keeps each request waiting. blnAnswered is set on the server's thread and read by
        ''' the test.
        ''' </summary>
        Public ReadOnly gate As New ManualResetEventSlim
        Public blnAnswered As Boolean
        Public Function Handle(context As Net.HttpListenerContext) As Boolean Implements WebServer.ISite.Handle
            ' The wait is bounded at 5000 ms, so a gate that is never set still lets the request
            ' finish.
            gate.Wait(5000)
            blnAnswered = True
            ' After the wait, every request gets an empty 404 and counts as handled.
            WebServer.Server.Reply(context, 404, "text/plain", "")
            Return True
        End Function
    End Class

    <Fact>
    Public Sub WebBrowser_NavigatedReturnsWhileTheFavIconIsStillLoading()
        Dim objSite As New HeldSite
        Using objServer As New WebServer.Server(WebServer.Server.FreePort())
            objServer.Add(objSite).Start()
            Dim frm As New frmWebBrowser
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            ' _browser is private, so the WebBrowser inside the form is reached by reflection.
            Dim browser = CType(GetType(frmWebBrowser).GetField("_browser", flags).GetValue(frm), WebBrowser)
            ' Mono has no browser engine here; Url gives back the WebBrowser's own url field.
            GetType(WebBrowser).GetField("url", flags).SetValue(browser, objServer.Address)
            ' The Navigated handler is called directly with the server address, as the page the
            ' browser reports.
            GetType(frmWebBrowser).GetMethod("browser_Navigated", flags).Invoke(frm, {browser, New WebBrowserNavigatedEventArgs(browser.Url)})
            ' The handler has returned while the site is still holding the request, so the icon
            ' fetch does not block it. A blocking fetch would return only after the 5 s wait, with
            ' blnAnswered set.
            Assert.False(objSite.blnAnswered)
            ' The form is disposed before the gate is released, and the release comes before End
            ' Using stops the server, so the held request is answered while the server still runs.
            frm.Dispose()
            objSite.gate.Set()
        End Using
    End Sub

End Class
