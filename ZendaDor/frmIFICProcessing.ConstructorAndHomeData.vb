' Builds the IFIC processing dock form, saves its state, reacts to licence changes and loads home
' filing data from the database files named in the IFIC template. PopulateHomeData opens each
' listed file that exists, using criteria built from the template. It collects the results into
' homeData and gathers a distinct, sorted list of notice IDs. InitializeColumns resets the list
' view to a fixed column set whose Tags hold each column's value type. UpdatePDFLinks then marks
' rows whose notice has a PDF on disk. SaveData returns an InitObject that Initialize accepts
' back, which is how UpdateLicence rebuilds the form.
Imports ZendaDor.Main
Imports System.ComponentModel

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

#Region "Constructor"
    Private blnClose As Boolean = False

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        toolExportText.Image = FileOperations.FileOperations.ImageTXT
        toolExportCSV.Image = FileOperations.FileOperations.ImageCSV
        toolExportDetailedText.Image = FileOperations.FileOperations.ImageTXT
        toolExportDetailedCSV.Image = FileOperations.FileOperations.ImageCSV

        ' The "PDF" key registered here must match the ImageKey that UpdatePDFLinks assigns.
        il.Images.Add("PDF", FileOperations.FileOperations.ImagePDF)
        il.Images.Add("HTML", FileOperations.FileOperations.ImageHTML)
    End Sub
#End Region

#Region "Save Data (frmDockInterface)"
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If IsInitialized Then
            ' An empty list saves Nothing instead of a ListViewData snapshot, along with the
            ' messages and the current state of the three show toggles.
            If lv.Items.Count = 0 Then Return New frmIFICProcessing.InitObject(objInit.objData, Nothing, messages.Data, toolShowContents.Checked, toolShowResults.Checked, toolShowMessages.Checked) Else Return New frmIFICProcessing.InitObject(objInit.objData, New ListViewData(lv), messages.Data, toolShowContents.Checked, toolShowResults.Checked, toolShowMessages.Checked)
        Else
            ' Before initialization the incoming objInit is handed back unchanged, so pending
            ' state survives a save round trip.
            Return objInit
        End If
    End Function
#End Region

#Region "Updating Licence"
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim blnPopulate As Boolean = MODULE_IFIC.Available
        ' Re-initializes only when the locked state disagrees with availability: locked while
        ' available, or unlocked while unavailable. Passing SaveData keeps the current results and
        ' messages.
        If IsLocked = blnPopulate Then Initialize(SaveData)
    End Sub
#End Region

#Region "Populate List View"
    Private Sub UpdatePDFLinks(lv As System.Windows.Forms.ListView)
        For Each lvi As ListViewItem In lv.Items
            If lvi.SubItems.Count > 0 AndAlso TypeOf lvi.SubItems(0).Tag Is ctrlListViewExtended.SubItem Then ' We are looking for the Notice ID here in the SubItem, make sure 'Notice ID' remains the first column.
                Dim itemSub As ctrlListViewExtended.SubItem = DirectCast(lvi.SubItems(0).Tag, ctrlListViewExtended.SubItem)
                If itemSub.Data IsNot Nothing Then
                    Dim strFileName As String = Main.ConstructSNLPDFPath(itemSub.Data.ToString)
                    ' The first sub-item is rebuilt either way, carrying the file path only when
                    ' the file exists. Re-running after a PDF appears or disappears brings each
                    ' row's icon and cell up to date.
                    If System.IO.File.Exists(strFileName) Then
                        lvi.ImageKey = ("PDF")
                        lvi.SubItems(0) = New ctrlListViewExtended.SubItem("", itemSub.Data.ToString, strFileName, False).toSubItem(lvi, lv.Font)
                    Else
                        lvi.ImageKey = ("")
                        lvi.SubItems(0) = New ctrlListViewExtended.SubItem("", itemSub.Data.ToString).toSubItem(lvi, lv.Font)
                    End If
                End If
            End If
        Next
    End Sub
#End Region

#Region "Populate Home Data"
    Private Sub InitializeColumns(lv As System.Windows.Forms.ListView)
        ' Headers are built in a throwaway ListView's collection and cloned into lv, because a
        ' ColumnHeader can belong to only one ListView.
        Dim cols As New System.Windows.Forms.ListView.ColumnHeaderCollection(New ListView())
        cols.Add("icon", "", 20)
        ' Each Tag records the value type of its column; the icon column has no Tag.
        cols.Add("ntc_id", "Notice ID", 70).Tag = GetType(Integer)
        cols.Add("adm", "Admin", 50).Tag = GetType(String)
        cols.Add("ntwk_org", "Net. Org.", 60).Tag = GetType(String)
        cols.Add("sat_name", "Satellite Name", 100).Tag = GetType(String)
        cols.Add("stn_name", "Earth Station Name", 100).Tag = GetType(String)
        cols.Add("long_nom", "Orb. Pos.", 60).Tag = GetType(Single)
        cols.Add("d_rcv", "Date Received", 90).Tag = GetType(Date)
        cols.Add("ssn_ref", "Reference", 70).Tag = GetType(String)
        cols.Add("ssn_no", "Number", 55).Tag = GetType(Integer)
        cols.Add("ssn_rev", "Rev", 40).Tag = GetType(String)
        cols.Add("ssn_rev_no", "RevNo", 50).Tag = GetType(Integer)
        cols.Add("plan_part", "Part", 40).Tag = GetType(String)
        cols.Add("wic_no", "IFIC", 45).Tag = GetType(Integer)
        cols.Add("d_wic", "IFIC Date", 70).Tag = GetType(Date)
        cols.Add("itu", "ITU (Processed)", 100).Tag = GetType(Boolean)
        cols.Add("sc", "SC (Processed)", 100).Tag = GetType(Boolean)
        cols.Add("comment", "Comment", 100).Tag = GetType(Boolean)
        cols.Add("check", "Check", 100).Tag = GetType(Boolean)
        cols.Add("zenrotor", "ZenroTor Applies", 100).Tag = GetType(Boolean)
        cols.Add("optional", "Optional", 100).Tag = GetType(Boolean)
        lv.BeginUpdate()
        lv.Items.Clear()
        lv.Columns.Clear()
        For Each col As System.Windows.Forms.ColumnHeader In cols
            Dim colNew As System.Windows.Forms.ColumnHeader = CType(col.Clone, System.Windows.Forms.ColumnHeader)
            ' Name and Tag are copied onto each clone explicitly.
            colNew.Name = col.Name
            colNew.Tag = col.Tag
            colNew.TextAlign = HorizontalAlignment.Center
            lv.Columns.Add(colNew)
        Next
        lv.EndUpdate()
    End Sub
    ''' <summary>
    ''' Returns False only when the template lists no data files. Otherwise it returns True, with
    ''' strError set to a warning when none or only some files loaded, so callers must check
    ''' strError even on True.
    ''' </summary>
    Private Function PopulateHomeData(ByRef strError As String) As Boolean
        vNoticeIDs = New List(Of Integer?)
        vNoticeCount = 0

        If objInit.objData.Template.lstData Is Nothing OrElse objInit.objData.Template.lstData.Count = 0 Then
            strError = "No data specified in the IFIC template."
            Return False
        End If

        ' The template criteria are built once and combined with each file's own criteria inside
        ' the loop.
        Dim oCriteria As ZendaDor.SQL.Search.SQLLogical = objInit.objData.Template.ToCriteria

        homeData = New List(Of FilingData)

        Dim blnError As Boolean = False
        For Each objDataFile As ZendaDor.IFIC_Processing.DatabaseData In objInit.objData.Template.lstData
            ' A missing file is skipped without setting blnError, so missing files warn only when
            ' every file is missing.
            If System.IO.File.Exists(objDataFile.Path) Then
                Dim objCriteria As ZendaDor.SQL.Search.interfaceCriteria = objDataFile.ToCriteria(oCriteria)
                Try
                    Dim fd As New FilingData(objCriteria, New Database.AccessDatabase(objDataFile.Path), objDataFile.SchemaKey)
                    homeData.Add(fd)

                    For Each nd As FilingData.NoticeData In fd.Notices
                        vNoticeIDs.Add(nd.NoticeID)
                        ' vNoticeCount counts duplicates while vNoticeIDs is later deduplicated.
                        ' For example, notice 5 in two files gives a count of 2 and IDs {5}.
                        vNoticeCount += 1
                    Next
                Catch Ex As Exception
                    ' If the failure happens while reading notices, fd is already in homeData and
                    ' some of its IDs are already added.
                    blnError = True
                End Try
            End If
        Next

        If vNoticeIDs.Count > 0 Then
            ' Sorting a list of nullable integers places any Nothing IDs first.
            vNoticeIDs = vNoticeIDs.Distinct.ToList
            vNoticeIDs.Sort()
        End If

        If homeData.Count = 0 Then
            strError = "The data specified in your IFIC template could not be loaded."
            Return True
        ElseIf blnError Then
            strError = "Some of the data specified in your IFIC template could not be loaded."
        End If
        Return True
    End Function

#End Region

End Class
