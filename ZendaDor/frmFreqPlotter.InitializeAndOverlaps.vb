' Hosts a dockable frequency-plot view: a tree of diagrams and overlaps beside a plot control,
' saved to and restored from an InitObject. Initialize shows the main view only when MODULE_FREQ
' is available, and otherwise shows the compatibility panel and locks the form. SaveData and
' UpdateLicence work together so a licence change re-runs Initialize with a fresh snapshot or the
' original object. GenerateOverlaps turns the stored overlap pairs into plot overlaps and tree
' nodes. PerformSelect keeps the plot selection and toolbar in step with the tree.
Partial Public Class frmFreqPlotter
    Inherits frmDock
    Implements frmDockInterface

    Private blnClose As Boolean = False

    ''' <summary>
    ''' Pairs of plot items whose shared frequencies are drawn as overlaps. After Initialize this
    ''' list object is the same one held by objInit, so entries removed in GenerateOverlaps also
    ''' disappear from it.
    ''' </summary>
    Private Overlaps As New List(Of OverlapData)
    Private dictCT As New Dictionary(Of String, System.Threading.CancellationTokenSource)

#Region "Form Methods"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Places toolDiagram directly to the right of tool on the same row, e.g. tool at x=3 with
        ' width 100 puts toolDiagram at x=103.
        tool.Location = New Point(3, 0)
        Dim intLeft As Integer = tool.Left + tool.Width
        toolDiagram.Location = New Point(intLeft, 0)

        toolOverlapExportTXT.Image = FileOperations.FileOperations.ImageTXT
        toolOverlapExportCSV.Image = FileOperations.FileOperations.ImageCSV

        ' Images are registered under string keys and the list is given to the tree, so tree nodes
        ' can pick an icon by key.
        il.Images.Add("DIAGRAMS", My.Resources.database2)
        il.Images.Add("UPLINK", My.Resources.beam_up)
        il.Images.Add("DOWNLINK", My.Resources.beam_down)
        il.Images.Add("DIAGRAM", My.Resources.freq_transponders)
        il.Images.Add("TRANSPONDER", My.Resources.freq_transponder)
        il.Images.Add("OVERLAPS", My.Resources.freq_overlaps)
        il.Images.Add("OVERLAP", My.Resources.freq_overlap)
        tree.ImageList = il

    End Sub

    ''' <summary>
    ''' Anything other than an InitObject only shows the error panel and leaves IsLocked and
    ''' IsInitialized unchanged.
    ''' </summary>
    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        If TypeOf (obj) Is InitObject Then
            objInit = DirectCast(obj, InitObject)
            'GET LICENCE DETAILS FOR THE COMPATIBILITY COMMANDS
            If MODULE_FREQ.Available = True Then
                If objInit.Overlaps IsNot Nothing Then
                    Overlaps = objInit.Overlaps
                End If
                ' A new tree must add the diagrams root first and the overlaps root second,
                ' because GenerateOverlaps and UpdateOverlaps read the overlaps root as
                ' tree.Nodes(1).
                If (objInit.TreeData Is Nothing) Then
                    tree.BeginUpdate()
                    Dim nodeAdd As TreeNode = DiagramsNode()
                    tree.Nodes.Add(nodeAdd)
                    Dim nodeOverlap As TreeNode = OverlapsNode()
                    tree.Nodes.Add(nodeOverlap)
                    tree.EndUpdate()
                Else
                    objInit.TreeData.PopulateTree(tree)
                End If
                splitCompatibility.Panel2Collapsed = False 'SHOW THE MAIN VIEW
                splitCompatibility.Panel1Collapsed = True 'HIDE THE INCOMPATIBLE VIEW

                ' Application settings load first, then settingsForm if present, so values from
                ' settingsForm override them.
                APP_SETTINGS.LoadFormSettings(Me, Name, False)
                If (settingsForm IsNot Nothing) Then
                    settingsForm.LoadFormSettings(Me, "", False)
                End If
                ' The ShowData flag controls the data panel, and the toolbar button mirrors it so
                ' SaveData can write it back.
                splitMain.Panel1Collapsed = Not objInit.ShowData
                toolShowData.Checked = Not splitMain.Panel1Collapsed
                If (objInit.Data IsNot Nothing) Then
                    plot.LoadData(objInit.Data)
                End If
                ' These flags gate AddData, SaveData and UpdateLicence.
                IsLocked = False
                IsInitialized = True
            Else
                lblCompatibility.Text = "You do not have a valid licence to view this frequency plot data. Please check your licence details in the options." 'SEND THE COMPATIBILITY ERROR MESSAGE
                btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False 'SHOW THE INCOMPATIBLE VIEW
                splitCompatibility.Panel2Collapsed = True 'HIDE THE MAIN VIEW
                IsLocked = True 'OBJECT NEEDS TO BE LOCKED
            End If
        Else
            'DISPLAY ERROR MESSAGE OR DEFAULT OBJECT IS OBJECT NOT PASSED TO FORM
            lblCompatibility.Text = "The initialization object associated with this frequency plot was not valid."

            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False 'SHOW THE INCOMPATIBLE VIEW
            splitCompatibility.Panel2Collapsed = True 'HIDE THE MAIN VIEW
        End If
    End Sub

    ''' <summary>
    ''' An uninitialized form, for example one locked for lack of a licence, hands back the object
    ''' it received, so its stored data is kept unchanged.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If Me.IsInitialized Then
            'CHECK IF THE OBJECT HAS BEEN INITIALIZED!
            'RETURN THE INITIALIZATION OBJECT
            Return New InitObject(New TreeViewData(tree), plot, Overlaps, toolShowData.Checked)
        Else
            'NOT INTIALIZED, RETURN OLD OBJECT
            Return objInit
        End If
    End Function

    ''' <summary>
    ''' IsLocked equal to availability means the state no longer matches: locked while the module is
    ''' now available (True = True), or unlocked while it is now unavailable (False = False). In
    ''' either case Initialize runs again with the current saved data.
    ''' </summary>
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim blnAvailable As Boolean = MODULE_FREQ.Available
        If Me.IsLocked = blnAvailable Then
            Me.Initialize(SaveData())
        End If
    End Sub

#End Region

#Region "Add Data and Filter"

    ''' <summary>
    ''' A locked or uninitialized form first tries to unlock through UpdateLicence. The data is
    ''' passed on to the other AddData overload, which takes its arguments in a different order.
    ''' </summary>
    Public Sub AddData(ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As ZendaDor.SQL.Search.interfaceCriteria, ByVal strName As String)
        If Not IsInitialized OrElse IsLocked Then
            UpdateLicence()
        End If
        ' Checked again because UpdateLicence may have left the form locked.
        If (IsInitialized And IsLocked = False) Then
            AddData(strName, objDataSource, objCriteria)
        End If
    End Sub

#End Region

#Region "Generate Overlaps"

    ''' <summary>
    ''' Rebuilds plot.Overlaps from scratch each time, so no plot overlap from an earlier run is
    ''' kept.
    ''' </summary>
    Private Sub GenerateOverlaps()
        plot.Overlaps.Clear()
        'REMOVE ANY WIHCH CANNOT FIND TRANSPONDER FOR
        For i As Integer = Overlaps.Count - 1 To 0 Step -1
            Dim overlap As OverlapData = Overlaps(i)
            Dim intIndexA As Integer = plot.Data.IndexOf(overlap.A)
            Dim intIndexB As Integer = plot.Data.IndexOf(overlap.B)
            If intIndexA = -1 OrElse intIndexB = -1 Then
                Overlaps.Remove(overlap)
            End If
        Next

        Dim cx As Integer = 0
        For Each overlap As OverlapData In Overlaps
            'CONSIDER FREQ OVERLAPS
            Dim objOverlap As Frequencies = overlap.A.ToFrequencies.Intersect(overlap.B.ToFrequencies)

            For Each objFreq As Frequency In objOverlap.Data
                Dim intIndexA As Integer = plot.Data.IndexOf(overlap.A)
                Dim intIndexB As Integer = plot.Data.IndexOf(overlap.B)
                ' When A sits later in plot.Data than B, Switch is called on the stored pair and
                ' the indices are read again before the plot overlap is built. For example, A at 5
                ' and B at 2 becomes 2 and 5.
                If intIndexA > intIndexB Then
                    overlap.Switch()
                    intIndexA = plot.Data.IndexOf(overlap.A)
                    intIndexB = plot.Data.IndexOf(overlap.B)
                End If
                Dim ovNew As New ctrlFreqPlot.Overlap(plot.Data.IndexOf(overlap.A), plot.Data.IndexOf(overlap.B), objFreq)
                ' Overlaps get a red border and a pale red fill.
                ovNew.borderColor = Color.FromArgb(255, 0, 0)
                ovNew.brushFillColor = Color.FromArgb(255, 220, 220)
                plot.Overlaps.Add(ovNew)
            Next
            cx += 1
        Next

        'UPDATE THE OVERLAP TREE
        Dim nodeOverlaps As TreeNode = tree.Nodes(1)
        ' Child nodes are rebuilt from plot.Overlaps, giving one node per shared frequency range
        ' rather than one per stored pair.
        tree.BeginUpdate()
        nodeOverlaps.Nodes.Clear()
        For Each ov As ctrlFreqPlot.Overlap In plot.Overlaps
            nodeOverlaps.Nodes.Add(OverlapToNode(ov, plot.Data))
        Next
        tree.EndUpdate()
    End Sub

    ''' <summary>
    ''' Refreshes the existing overlap nodes in place without rebuilding them. It does nothing until
    ''' the overlaps root exists.
    ''' </summary>
    Private Sub UpdateOverlaps()
        If tree.Nodes.Count > 1 Then
            tree.BeginUpdate()

            Dim nodeOverlaps As TreeNode = tree.Nodes(1)
            For Each nodeOverlapX As TreeNode In nodeOverlaps.Nodes
                UpdateOverlapNode(nodeOverlapX, plot.Data)
            Next
            tree.EndUpdate()
        End If
    End Sub

#End Region

#Region "Select Objects"

    ''' <summary>
    ''' Depth-first search that compares tags by reference. It stops descending below a match but
    ''' still visits siblings, so if several nodes carry the same object, the last one visited ends
    ''' up selected.
    ''' </summary>
    Private Sub SelectObject(ByVal node As TreeNode, ByVal obj As Object)
        If node.Tag Is obj Then
            node.TreeView.SelectedNode = node
            node.EnsureVisible()
        Else
            For Each n As TreeNode In node.Nodes
                SelectObject(n, obj)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Exact type comparison, so only these three types reach the plot. Any other tag, or no
    ''' selection, passes Nothing and clears the plot selection.
    ''' </summary>
    Private Sub PerformSelect()
        Dim objNewSelect As ctrlFreqPlot.fObject = Nothing
        If (tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing) Then
            Dim objType As Type = tree.SelectedNode.Tag.GetType
            If objType Is GetType(ctrlFreqPlot.Diagram) Then
                objNewSelect = DirectCast(tree.SelectedNode.Tag, ctrlFreqPlot.Diagram)
            ElseIf objType Is GetType(ctrlFreqPlot.Transponder) Then
                objNewSelect = DirectCast(tree.SelectedNode.Tag, ctrlFreqPlot.Transponder)
            ElseIf objType Is GetType(ctrlFreqPlot.Overlap) Then
                objNewSelect = DirectCast(tree.SelectedNode.Tag, ctrlFreqPlot.Overlap)
            End If
        End If

        plot.ChangeSelectedObject(objNewSelect)

        'UPDATE THE TOOLBAR STRIP ITEMS
        Dim objButtons As ToolStrip = Nothing
        If (tree.SelectedNode IsNot Nothing AndAlso tree.SelectedNode.Tag IsNot Nothing) Then
            Dim objType As Type = tree.SelectedNode.Tag.GetType
            If objType Is GetType(ctrlFreqPlot.Diagram) Then
                UpdateDiagramButtons()
                objButtons = toolDiagram
            ElseIf objType Is GetType(ctrlFreqPlot.Transponder) Then
                UpdateTransponderButtons()
                objButtons = toolTransponder
            ElseIf objType Is GetType(String) AndAlso tree.SelectedNode.Tag.ToString = "OVERLAPS" Then
                UpdateOverlapButtons()
                objButtons = toolOverlap
            End If
        End If

        ' When show-data is unchecked, all three contextual toolbars are hidden whatever is
        ' selected.
        toolDiagram.Visible = (objButtons Is toolDiagram AndAlso toolShowData.Checked)
        toolTransponder.Visible = (objButtons Is toolTransponder AndAlso toolShowData.Checked)
        toolOverlap.Visible = (objButtons Is toolOverlap AndAlso toolShowData.Checked)
    End Sub

#End Region

End Class
