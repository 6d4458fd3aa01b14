' Defines the event-argument types this tree control passes with its events, and builds the
' drop-down menus that send the selected tree node's search criteria to TLE analysis windows. When
' a tool-strip or menu drop-down opens, the control raises a query event whose handlers supply the
' open analysis forms, and the menu is rebuilt from that list. Choosing "To New" or a named form
' checks the data source, converts the selected node with CriteriaFromTreeNode and raises a
' summary event that carries either that form or Nothing. The UCS and Space-Track regions follow
' the same path, each with its own summary event.
Imports System.Windows.Forms
Imports System.Linq

Partial Public Class ctrlOutputTree
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pairs a tree node with the search item tied to it, so a handler gets both in one argument.
    ''' </summary>
    Public Class PerformSearchEventArgs
        Inherits EventArgs

        Public Property node As TreeNode
        Public Property obj As SearchTreeObjects.SearchItem

        Public Sub New(ByVal _node As TreeNode, ByVal _obj As SearchTreeObjects.SearchItem)
            node = _node
            obj = _obj
        End Sub
    End Class

    Public Class SearchEventArgs
        Inherits EventArgs

        Public Property obj As SQL.Search

        Public Sub New(ByVal _obj As SQL.Search)
            obj = _obj
        End Sub
    End Class

    Public Class CriteriaEventArgs
        Inherits EventArgs

        Public Property obj As SQL.Search.interfaceCriteria

        Public Sub New(ByVal _obj As SQL.Search.interfaceCriteria)
            obj = _obj
        End Sub
    End Class

    ''' <summary>
    ''' Carries the list of forms that query handlers fill in. Its lst property is writable, so a
    ''' handler may also replace the list.
    ''' </summary>
    Public Class FormListEventArgs
        Inherits EventArgs

        Public Property lst As IEnumerable(Of frmDock)

        Public Sub New(ByVal _lst As IEnumerable(Of frmDock))
            lst = _lst
        End Sub
    End Class

    ''' <summary>
    ''' The frm property is Nothing when the user picks "To New", and holds the chosen form when the
    ''' user picks an existing window.
    ''' </summary>
    Public Class FormEventArgs
        Inherits EventArgs

        Public Property obj As SQL.Search.interfaceCriteria
        Public Property frm As frmDock
        Public Sub New(ByVal _obj As SQL.Search.interfaceCriteria, ByVal _frm As frmDock)
            obj = _obj
            frm = _frm
        End Sub
    End Class

    Public Class SearchTreeEventArgs
        Inherits EventArgs

        Public Property obj As ctrlSearchTree

        Public Sub New(ByVal _obj As ctrlSearchTree)
            obj = _obj
        End Sub
    End Class

#Region "UCSTLEs"

    ''' <summary>
    ''' The list of forms starts empty, so with no handlers attached, or none adding forms, the menu
    ''' is just "To New". With two open forms the result is "To New", a separator and two "To
    ''' '&lt;title&gt;'" items, four in all. Each element of args.lst is cast to frmAnalysis_TLE, so
    ''' any other type in the list throws an InvalidCastException. This builder raises
    ''' OnSpaceTrackTLEDropDown, the same query event that SpaceTrackTLE_BuildMenuItems raises.
    ''' </summary>
    Private Function UCSTLE_BuildMenuItems() As List(Of ToolStripItem)
        Dim args As New FormListEventArgs(New List(Of frmAnalysis_TLE))
        OnSpaceTrackTLEDropDown(args)

        Dim results As New List(Of ToolStripItem)
        Dim tsi As ToolStripMenuItem
        tsi = New ToolStripMenuItem("To New")
        AddHandler tsi.Click, AddressOf toolUCSSpaceTrackTLENew_Click
        results.Add(tsi)

        ' The separator is added only when at least one form follows it, so an empty list leaves
        ' no trailing separator.
        If args.lst.Count > 0 Then
            results.Add(New ToolStripSeparator)
        End If

        For Each f As frmAnalysis_TLE In args.lst
            tsi = New ToolStripMenuItem("To '" & f.Text & "'")
            ' The Tag carries the target form to toolUCSTLEExisting_Click, which checks its type
            ' again before using it.
            tsi.Tag = f

            AddHandler tsi.Click, AddressOf toolUCSTLEExisting_Click
            results.Add(tsi)
        Next f

        Return results
    End Function

    Private Sub toolUCSTLE_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles toolUCSTLE.ButtonClick
        ' A null sender fails this check and nothing happens, which is why the "To New" handler
        ' passes the tool button itself as the sender.
        If TypeOf sender Is ToolStripItem Then
            If objDataSource.Exists(Me.ParentForm, True) Then
                ' Passing Nothing for the form leaves the summary event with no target, which is
                ' the "To New" case.
                OnUCSTLESummary(New FormEventArgs(CriteriaFromTreeNode(tree.SelectedNode), Nothing))
            End If
        End If
    End Sub

    Private Sub toolUCSSpaceTrackTLENew_Click(ByVal sender As Object, ByVal e As EventArgs)
        toolUCSTLE_ButtonClick(toolUCSTLE, Nothing)
    End Sub

    Private Sub toolUCSTLEExisting_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is ToolStripItem Then
            Dim tsi As ToolStripItem = sender
            If TypeOf tsi.Tag Is frmAnalysis_TLE Then
                If objDataSource.Exists(Me.ParentForm, True) Then
                    ' The Tag goes in as the frmDock argument through an implicit conversion from
                    ' Object.
                    OnUCSTLESummary(New FormEventArgs(CriteriaFromTreeNode(tree.SelectedNode), tsi.Tag))
                End If
            End If
        End If
    End Sub

    Private Sub toolUCSTLE_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolUCSTLE.DropDownOpening
        ' Old items are cleared first so that repeated openings do not pile up entries and the
        ' list reflects the forms open right now.
        toolUCSTLE.DropDownItems.Clear()
        toolUCSTLE.DropDownItems.AddRange(UCSTLE_BuildMenuItems.ToArray)
    End Sub

    Private Sub mnuUCSTLE_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUCSTLE.DropDownOpening
        mnuUCSTLE.DropDownItems.Clear()
        mnuUCSTLE.DropDownItems.AddRange(UCSTLE_BuildMenuItems.ToArray)
    End Sub

    Private Sub toolSpaceTrackUCS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolSpaceTrackUCS.Click
        If objDataSource.Exists(Me.ParentForm, True) Then
            ' Sends the criteria alone, with no target form, after the same data-source check.
            OnSpaceTrackUCSOutput(New CriteriaEventArgs(CriteriaFromTreeNode(tree.SelectedNode)))
        End If
    End Sub

    Private Sub mnuSpaceTrackUCS_Click(sender As System.Object, e As System.EventArgs) Handles mnuSpaceTrackUCS.Click
        ' Forwards the menu click to the tool-strip handler so both entry points share one path.
        toolSpaceTrackUCS_Click(toolSpaceTrackUCS, Nothing)
    End Sub

#End Region

#Region "Space-Track TLEs"

    ''' <summary>
    ''' Mirrors UCSTLE_BuildMenuItems, but its items call the Space-Track handlers, which raise
    ''' OnSpaceTrackTLESummary.
    ''' </summary>
    Private Function SpaceTrackTLE_BuildMenuItems() As List(Of ToolStripItem)
        Dim args As New FormListEventArgs(New List(Of frmAnalysis_TLE))
        OnSpaceTrackTLEDropDown(args)

        Dim results As New List(Of ToolStripItem)
        Dim tsi As ToolStripMenuItem
        tsi = New ToolStripMenuItem("To New")
        AddHandler tsi.Click, AddressOf toolSpaceTrackTLENew_Click
        results.Add(tsi)

        If args.lst.Count > 0 Then
            results.Add(New ToolStripSeparator)
        End If

        For Each f As frmAnalysis_TLE In args.lst
            tsi = New ToolStripMenuItem("To '" & f.Text & "'")
            tsi.Tag = f

            AddHandler tsi.Click, AddressOf toolSpaceTrackTLEExisting_Click
            results.Add(tsi)
        Next f

        Return results
    End Function

    Private Sub toolSpaceTrackTLE_ButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles toolSpaceTrackTLE.ButtonClick
        If TypeOf sender Is ToolStripItem Then
            If objDataSource.Exists(Me.ParentForm, True) Then
                OnSpaceTrackTLESummary(New FormEventArgs(CriteriaFromTreeNode(tree.SelectedNode), Nothing))
            End If
        End If
    End Sub

    Private Sub toolSpaceTrackTLENew_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes the split button as the sender so that the ToolStripItem check in the button
        ' handler passes.
        toolSpaceTrackTLE_ButtonClick(toolSpaceTrackTLE, Nothing)
    End Sub

    Private Sub toolSpaceTrackTLEExisting_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is ToolStripItem Then
            Dim tsi As ToolStripItem = sender
            ' A menu item whose Tag is not an analysis form does nothing when clicked.
            If TypeOf tsi.Tag Is frmAnalysis_TLE Then
                If objDataSource.Exists(Me.ParentForm, True) Then
                    OnSpaceTrackTLESummary(New FormEventArgs(CriteriaFromTreeNode(tree.SelectedNode), tsi.Tag))
                End If
            End If
        End If
    End Sub

    Private Sub toolSpaceTrackTLE_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSpaceTrackTLE.DropDownOpening
        toolSpaceTrackTLE.DropDownItems.Clear()
        toolSpaceTrackTLE.DropDownItems.AddRange(SpaceTrackTLE_BuildMenuItems.ToArray)
    End Sub

    Private Sub mnuSpaceTrackTLE_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpaceTrackTLE.DropDownOpening
        ' Rebuilt on every opening for the same reason as the tool-strip drop-down.
        mnuSpaceTrackTLE.DropDownItems.Clear()
        mnuSpaceTrackTLE.DropDownItems.AddRange(SpaceTrackTLE_BuildMenuItems.ToArray)
    End Sub

#End Region

#Region "Search Session"

    ''' <summary>
    ''' Pairs an action label with the TreeViewData it applies to. Both are public fields, set once
    ''' in the constructor.
    ''' </summary>
    Private Class UNDO_ITEM
        Public action As String
        Public data As TreeViewData

        Public Sub New(ByVal strAction As String, ByVal objData As TreeViewData)
            action = strAction
            data = objData
        End Sub

    End Class

#End Region

End Class
