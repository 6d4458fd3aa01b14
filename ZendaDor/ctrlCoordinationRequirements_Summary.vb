Imports ITUAPI.GIMS
Imports ZendaDor.IFIC_Processing
Imports ZendaDor.IFIC_Processing.ItemTag
Imports ZendaDor.Coordination
Imports ZendaDor.FileOperations.FileOperations

Public Class ctrlCoordinationRequirements_Summary : Implements IFIC_Processing.CoordinationRequirements

#Region "Interface/Common - DO NOT CHANGE"

#Region "0 Class Variables"

    Public Data As ZendaDor.IFIC_Processing.ItemTag
    Public Property Admin As String Implements IFIC_Processing.CoordinationRequirements.Admin

#End Region

#Region "1 State - DO NOT CHANGE"

    Public Property NetworkOrganisation As String Implements IFIC_Processing.CoordinationRequirements.NetworkOrganisation
    Public Property State As IFIC_Processing.tabState Implements IFIC_Processing.CoordinationRequirements.State
        Get
            Return _state
        End Get
        Set(ByVal value As IFIC_Processing.tabState)
            _state = value
            ' Every assignment raises StateChanged, even when the value is the same. ColourRow
            ' only assigns when it lowers the level, so from there the event fires only on a real
            ' change.
            OnStateChanged(New StateChangedEventArgs(value))
        End Set
    End Property
    ''' <summary>
    ''' Starts at E_NoData, the highest level, so that ColourRow can only lower it from there.
    ''' </summary>
    Private _state As ZendaDor.IFIC_Processing.tabState = IFIC_Processing.tabState.E_NoData

#End Region

#Region "2 Events - DO NOT CHANGE"

    Public Event BrowseToHomeData(ByVal sender As Object, ByVal e As ZendaDor.IFIC_Processing.HomeDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.BrowseToHomeData
    Public Event BrowseToInterfererData(ByVal sender As Object, ByVal e As ZendaDor.IFIC_Processing.InterfererDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.BrowseToInterfererData
    Public Event RequestAllHomeData(ByVal sender As Object, ByVal e As ZendaDor.IFIC_Processing.RequestAllHomeDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.RequestAllHomeData
    Public Event RequestHomeData(ByVal sender As Object, ByVal e As ZendaDor.IFIC_Processing.RequestHomeDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.RequestHomeData
    Public Event RequestIndexData(ByVal sender As Object, ByVal e As ZendaDor.IFIC_Processing.RequestIndexDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.RequestIndexData
    Public Event ShowForm(ByVal sender As Object, ByVal e As ZendaDor.IFIC_Processing.ShowFormEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.ShowForm
    Public Event StateChanged(ByVal sender As Object, ByVal e As ZendaDor.IFIC_Processing.StateChangedEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.StateChanged

    Public Event ErrorOccurred(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.ErrorOccurred
    Public Event WarningOccurred(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.WarningOccurred
    Public Event MessageOccurred(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Implements ZendaDor.IFIC_Processing.CoordinationRequirements.MessageOccurred

    Protected Overridable Sub OnBrowseToHomeData(e As HomeDataEventArgs)
        RaiseEvent BrowseToHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnBrowseToInterfererData(e As InterfererDataEventArgs)
        RaiseEvent BrowseToInterfererData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestAllHomeData(e As RequestAllHomeDataEventArgs)
        RaiseEvent RequestAllHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestHomeData(e As RequestHomeDataEventArgs)
        RaiseEvent RequestHomeData(Me, e)
    End Sub
    Protected Overridable Sub OnRequestIndexData(e As RequestIndexDataEventArgs)
        RaiseEvent RequestIndexData(Me, e)
    End Sub
    Protected Overridable Sub OnShowForm(e As ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub
    Protected Overridable Sub OnStateChanged(e As StateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub
    Protected Overridable Sub OnErrorOccurred(e As ZendaDor.Coordination.InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(e As ZendaDor.Coordination.InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(e As ZendaDor.Coordination.InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub

#End Region

#End Region

#Region "A Class Variables"

    ''' <summary>
    ''' Both analysis states are copied from the ItemTag in Initialize. They decide the row colours
    ''' and the italic font.
    ''' </summary>
    Private analysisITU As enumprocessState = enumprocessState.NotPerformed
    Private analysisSC As enumprocessState = enumprocessState.NotPerformed

    Private dataITU As List(Of SummaryData) = Nothing
    Private dataSC As List(Of SummaryData) = Nothing

#End Region

#Region "Initialize - DO NOT CHANGE"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        freqPlot.plot.Title = "Frequencies Applicable"

        toolExportText.Image = ImageTXT
        toolExportCSV.Image = ImageCSV

    End Sub
    ''' <summary>
    ''' Initialize assigns Data and reads processStateITU, processStateSC, summarySC and summaryITU
    ''' from it, so _data must not be Nothing. Columns are rebuilt before DisplayData fills the
    ''' rows.
    ''' </summary>
    Public Sub Initialize(ByVal _Admin As String, ByVal _NetworkOrganisation As String, ByVal _data As ItemTag)

        ' The plot panel stays hidden until exactly one row is selected.
        splitMain.Panel2Collapsed = True

        ' Assign Admin & Network
        Admin = _Admin
        NetworkOrganisation = _NetworkOrganisation

        ' Build Array of Summary Data
        Data = _data

        ' Initialize the Columns
        InitializeColumns()

        ' Set the Local Variables
        analysisITU = Data.processStateITU
        analysisSC = Data.processStateSC
        dataSC = Data.summarySC
        dataITU = Data.summaryITU

        DisplayData()

    End Sub

#End Region

#Region "ListView"

    Private Sub InitializeColumns()

        ' Define the Local list of Columns
        Dim newColumns As New ListView.ColumnHeaderCollection(New ListView())

        ' Add the Columns Needed
        newColumns.Add("provn", "Provision", 80)
        newColumns.Add("adm", "Admin", 80)

        ' Clear all the Columns
        lvData.Columns.Clear()

        ' Add All the Columns Needed
        For Each col As ColumnHeader In newColumns

            ' Create and Add the New Column
            Dim colX As ColumnHeader = col.Clone
            ' DisplayData matches columns by Name ("provn", "adm"), so the name must carry over to
            ' the clone.
            colX.Name = col.Name
            colX.TextAlign = HorizontalAlignment.Center

            ' Add the New Column
            lvData.Columns.Add(colX)

        Next

    End Sub

    Private Sub DisplayData()

        ' Create List of Items
        Dim items As New List(Of ListViewItem)

        ' Compile List of ITU & SC Provisions
        Dim provsITU As List(Of Space_Coordination_Provision) = SummaryData.RetrieveProvisionList(dataITU)
        Dim provsSC As List(Of Space_Coordination_Provision) = SummaryData.RetrieveProvisionList(dataSC)
        ' Union drops provisions that appear in both lists, using the provision type's own
        ' equality. Sorting afterwards gives the row order.
        Dim provns As List(Of Space_Coordination_Provision) = (From p In provsITU.Union(provsSC) Select p).ToList
        provns.Sort()

        ' Build a Set of the Provisions
        Dim hashProvisions As New HashSet(Of Space_Coordination_Provision)
        If (provns IsNot Nothing) Then
            For Each provn As Space_Coordination_Provision In provns
                hashProvisions.Add(provn)
            Next
        End If

        ' Go through each Provision
        For Each provn As Space_Coordination_Provision In hashProvisions

            ' Retrieve the SummaryData's
            Dim objITU As SummaryData = SummaryData.FindDataByProvision(provn, dataITU)
            Dim objSC As SummaryData = SummaryData.FindDataByProvision(provn, dataSC)

            ' Compile list of admins from ITU and SC
            Dim adminsITU As List(Of String) = New List(Of String)
            If (objITU IsNot Nothing) Then adminsITU = objITU.RetrieveAdminList()
            Dim adminsSC As List(Of String) = New List(Of String)
            If (objSC IsNot Nothing) Then adminsSC = objSC.RetrieveAdminList()
            ' An administration gets one row per provision whether it appears in the ITU list, the
            ' SC list or both. The missing side's item stays Nothing.
            Dim admins As List(Of String) = (From a In adminsITU.Union(adminsSC) Select a).ToList()
            admins.Sort()

            ' Build a Set of the Administrations
            Dim hashAdmins As New HashSet(Of String)

            ' Italic Font where the Provision is not analysed
            Dim fnt As New Font(lvData.Font.Name, lvData.Font.Size)
            ' Italic is applied only when both analyses are Completed and ZendaDor does not
            ' analyse this provision itself.
            If analysisITU = enumprocessState.Completed AndAlso analysisSC = enumprocessState.Completed Then
                If Not Space_Coordination_Provision.AnalysedByZendaDor.Contains(provn) Then
                    fnt.Dispose()
                    fnt = New Font(lvData.Font.Name, lvData.Font.Size, FontStyle.Italic)
                End If
            End If

            If (admins IsNot Nothing) Then
                For Each adm As String In admins
                    hashAdmins.Add(adm)
                Next
            End If

            ' Go through each Administration
            For Each adm As String In hashAdmins

                ' Define subitems List
                Dim objsubitems As New List(Of ctrlListViewExtended.SubItem)

                ' Retrieve the ITU Item details, if available
                Dim itemITU As SummaryData.Item = Nothing
                If (objITU IsNot Nothing) Then itemITU = objITU.FindItem(adm)

                ' Retrieve the SC Item details, if available
                Dim itemSC As SummaryData.Item = Nothing
                If (objSC IsNot Nothing) Then itemSC = objSC.FindItem(adm)

                ' Colour for ITU Only, SC Only or no comment
                Dim rowColour As Color? = ColourRow(itemITU, itemSC)

                ' Go through each Column
                For Each col As ColumnHeader In lvData.Columns

                    ' Add to ListView depending on value
                    Dim sSubItem As ctrlListViewExtended.SubItem = Nothing
                    Select Case col.Name
                        ' These keys must match the names given in InitializeColumns. An unmatched
                        ' column leaves sSubItem as Nothing.
                        Case "provn" : sSubItem = New ctrlListViewExtended.SubItem(provn.ToString, provn.ToString)
                        Case "adm" : sSubItem = New ctrlListViewExtended.SubItem(adm, adm)
                    End Select

                    ' Colour for ITU Only, SC Only or no comment
                    Dim cellColour As Color? = Nothing
                    If rowColour Is Nothing Then cellColour = ColourCell(itemITU, itemSC, col.Name)
                    ' A row colour always wins over a cell colour. ColourCell is only consulted
                    ' when the row has no colour.
                    If rowColour IsNot Nothing Then sSubItem.backColor = rowColour
                    If rowColour Is Nothing AndAlso cellColour IsNot Nothing Then sSubItem.backColor = cellColour
                    If sSubItem IsNot Nothing Then objsubitems.Add(sSubItem)

                Next

                ' Add to Collection
                Dim objlvi As ListViewItem = New ctrlListViewExtended.Item(Nothing, objsubitems).ToItem(fnt)
                ' The selection handler reads this cache to plot the bands. Either item may be
                ' Nothing, so both are checked there.
                objlvi.Tag = New ItemCache(itemITU, itemSC)
                items.Add(objlvi)

            Next

        Next

        ' Clear the Items
        lvData.Items.Clear()

        ' Check if there are items to add
        If (items.Count > 0) Then

            ' Show the ListView and add items
            splitCompatibility.Panel2Collapsed = False
            splitCompatibility.Panel1Collapsed = True

            ' BeginUpdate/EndUpdate suppresses a repaint for each added item.
            lvData.BeginUpdate()
            lvData.Items.AddRange(items.ToArray)
            lvData.EndUpdate()

        Else

            ' Default Results Panel
            lblCompatibility.Text = "No coordination summary data to show."
            ' The message panel here is informational only, so Refresh is hidden.
            btnCompatibilityRefresh.Visible = False

            ' Show the Results Panel
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

        End If

    End Sub

    Private Function ColourRow(itemITU As SummaryData.Item, itemSC As SummaryData.Item) As Color?

        ' Colour for ITU Only, SC Only or no comment
        Dim rowColour As Color? = Nothing

        ' Give a State LoadedITU & LoadedSC if not complete
        If analysisITU = enumprocessState.Completed AndAlso analysisSC = enumprocessState.Completed Then

            ' Set to ITU vs SC if all SC are ITU's or some ITU's
            If itemITU IsNot Nothing AndAlso itemSC IsNot Nothing Then

                ' Maximum Level of State if both ITU & SC have rows
                If (State > tabState.B_SC_ITU) Then State = tabState.B_SC_ITU

                ' Set to ITU Only if no SC Rows at all
            ElseIf itemITU IsNot Nothing Then

                ' Maximum Level of State for ITU Only
                If (State > tabState.D_notSC_ITU) Then State = tabState.D_notSC_ITU

                ' Colour the entry in YELLOW based purely on SC
                rowColour = frmIFICProcessing.COLOUR_YELLOW

                ' Set to SC only if there are no ITU Rows at all
            ElseIf itemSC IsNot Nothing Then

                ' Set to Default Colour of SC Only
                If itemSC.RequireComment Then

                    ' Maximum Level of State for SC Only
                    If (State > tabState.A_SC_notITU) Then State = tabState.A_SC_notITU

                    ' Colour the entry in RED
                    rowColour = frmIFICProcessing.COLOUR_RED

                ElseIf itemSC.OptionalComment Then

                    ' Maximum Level of State for SC Only
                    If (State > tabState.C_SCoptional_notITU) Then State = tabState.C_SCoptional_notITU

                    ' Colour the entry in BLUE
                    rowColour = frmIFICProcessing.COLOUR_BLUE

                End If

            End If

        Else

            ' If either analysis is not Completed, every row caps State at B_SC_ITU and gets no
            ' colour. Yellow, red and blue only appear once both analyses have finished.
            If (State > tabState.B_SC_ITU) Then State = tabState.B_SC_ITU

        End If

        ' Return the Colour
        Return rowColour

    End Function
    Private Function ColourCell(itemITU As SummaryData.Item, objSC As SummaryData.Item, columnName As String) As Color?
        Return Nothing
    End Function

    ''' <summary>
    ''' ItemSelectionChanged also fires when an item is deselected, so the plot is cleared first. It
    ''' is rebuilt only for a single selected row that carries an ItemCache.
    ''' </summary>
    Private Sub lvData_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvData.ItemSelectionChanged

        ' Reset the Data
        freqPlot.Clear()

        ' Set according to the List
        If e.IsSelected AndAlso lvData.SelectedItems.Count = 1 AndAlso TypeOf lvData.SelectedItems(0).Tag Is ItemCache Then

            ' Add all data in view
            Dim objCache As ItemCache = lvData.SelectedItems(0).Tag

            ' Add to Diagram if ITU
            If objCache.itemITU IsNot Nothing Then

                ' Create Title
                Dim title As String = "ITU Analysis"
                ' Items flagged blnAddedByNetwork are marked in the diagram title.
                If objCache.itemITU.blnAddedByNetwork Then title &= " (Network Level Only)"

                ' Build Collection of Transponders
                Dim lstTransponders As New List(Of ctrlFreqPlot.Transponder)
                For Each freq As Frequency In objCache.itemITU.FreqDn.Data
                    lstTransponders.Add(New ctrlFreqPlot.Transponder("", freq, Direction.Downlink))
                Next
                For Each freq As Frequency In objCache.itemITU.FreqUp.Data
                    lstTransponders.Add(New ctrlFreqPlot.Transponder("", freq, Direction.Uplink))
                Next
                ' Down and up transponders are merged before sorting, so the plot order follows
                ' the transponder type's own comparison, not direction.
                lstTransponders.Sort()

                ' Instantiate the Diagram & Add to the List
                Dim objDiagram As New ctrlFreqPlot.Diagram(title, lstTransponders)
                objDiagram.blnShowTitle = True
                freqPlot.AddData(objDiagram)

            End If

            ' Add to Diagram if SC
            If objCache.itemSC IsNot Nothing Then

                Dim lstTransponders As New List(Of ctrlFreqPlot.Transponder)

                ' Add Mandatory Frequency
                For Each freq As Frequency In objCache.itemSC.FreqDn.Data
                    lstTransponders.Add(New ctrlFreqPlot.Transponder("", freq, Direction.Downlink))
                Next
                For Each freq As Frequency In objCache.itemSC.FreqUp.Data
                    lstTransponders.Add(New ctrlFreqPlot.Transponder("", freq, Direction.Uplink))
                Next

                ' Calculate Optional Freq (those that are NOT already in the Mandatory)
                Dim newFrequenciesDn As Frequencies = objCache.itemSC.OptionalFreqDn.Except(objCache.itemSC.FreqDn)
                For Each freq As Frequency In newFrequenciesDn.Data
                    Dim item As New ctrlFreqPlot.Transponder("", freq, Direction.Downlink)
                    item.brushFillColor = Color.White
                    lstTransponders.Add(item)
                Next
                Dim newFrequenciesUp As Frequencies = objCache.itemSC.OptionalFreqUp.Except(objCache.itemSC.FreqUp)
                For Each freq As Frequency In newFrequenciesUp.Data
                    Dim item As New ctrlFreqPlot.Transponder("", freq, Direction.Uplink)
                    item.brushFillColor = Color.White
                    lstTransponders.Add(item)
                Next

                ' Sort all transponders
                lstTransponders.Sort()

                ' Instantiate the Diagram & Add to the List
                Dim objDiagram As New ctrlFreqPlot.Diagram("ZendaDor Analysis", lstTransponders)
                objDiagram.blnShowTitle = True
                freqPlot.AddData(objDiagram)

            End If

            ' Reset Zoom
            freqPlot.ResetView()

            ' Show the Panel
            splitMain.Panel2Collapsed = False

        Else

            ' Hide the Panel
            splitMain.Panel2Collapsed = True

        End If

    End Sub

    <Serializable()>
    Public Class ItemCache

        Public itemITU As SummaryData.Item = Nothing
        Public itemSC As SummaryData.Item = Nothing

        ''' <summary>
        ''' Either argument may be Nothing when the administration appears in only one analysis.
        ''' </summary>
        Public Sub New(objITU As SummaryData.Item, objSC As SummaryData.Item)
            itemITU = objITU
            itemSC = objSC
        End Sub
    End Class

#End Region

#Region "Output"

    Private Sub tool_Click(sender As Object, e As EventArgs) Handles _
        toolExport.ButtonClick, toolExportText.Click, toolExportCSV.Click

        If TypeOf sender Is ToolStripSplitButton Then

            Select Case CType(sender, ToolStripSplitButton).Name
                ' Clicking the main part of the split button performs the text export by reusing
                ' the menu item's branch.
                Case toolExport.Name : tool_Click(toolExportText, Nothing)
            End Select

        ElseIf TypeOf sender Is ToolStripMenuItem Then

            Select Case CType(sender, ToolStripMenuItem).Name

                Case toolExportText.Name
                    Dim filInfo As IO.FileInfo = ConstructOutputFileName("Summary", "txt", True, Nothing)
                    Using s As New IO.StreamWriter(filInfo.FullName)
                        ' The text export is tab separated.
                        s.Write(lvData.ExportData(True, False, vbTab, True))
                    End Using
                    ' The exported file is only opened when the control is hosted in a frmDock.
                    ' Otherwise it is just written.
                    If TypeOf ParentForm Is frmDock Then Main.OpenLink(ParentForm, filInfo.FullName)

                Case toolExportCSV.Name
                    Dim filInfo As IO.FileInfo = ConstructOutputFileName("Summary", "csv", True, Nothing)
                    Using s As New IO.StreamWriter(filInfo.FullName)
                        ' CSV uses the current culture's list separator. In locales whose decimal
                        ' separator is a comma this is usually ";", so the file opens correctly in
                        ' spreadsheet software set to that culture.
                        s.Write(lvData.ExportData(True, False, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator, True))
                    End Using
                    If TypeOf ParentForm Is frmDock Then Main.OpenLink(ParentForm, filInfo.FullName)

            End Select

        End If

    End Sub

#End Region

End Class
