Imports ZendaDor.PFD_Downlink_Limits

''' <summary>
''' Dialog that picks one downlink PFD limit. The tree lists the two custom kinds (a fixed PFD, a PFD
''' by angle of arrival), each edited in its own control, and, after Initialize, the built-in limit
''' lists (LimitList.ToNodes) with whether each limit applies to the given groups. After OK, Data
''' holds the edited custom limit or a copy of the chosen built-in one.
''' </summary>
Public Class frmPFDDownlinkLimit
    Inherits Form

    Private WithEvents tree As New TreeView With {.Dock = DockStyle.Left, .Width = 220, .HideSelection = False}
    Private ctrlFixed As New ctrlPFDDownlinkLimit_Fixed With {.Dock = DockStyle.Fill}
    Private ctrlAngle As New ctrlPFDDownlinkLimit_ByArrivalAngle With {.Dock = DockStyle.Fill}
    Private lblInfo As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}
    Private pnl As New Panel With {.Dock = DockStyle.Fill}
    Private WithEvents btnOK As New Button With {.Text = "OK"}
    Private btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
    Private nodeFixed As New TreeNode("Fixed PFD limit")
    Private nodeAngle As New TreeNode("PFD limit by angle of arrival")
    Private objGroupV As Coordination.Data.cGroupData
    Private objGroupI As Coordination.Data.cGroupData

    ' Taken on OK: under Mono the tree no longer has its selected node once the dialog has closed.
    Private objData As interfaceLimit

    Public ReadOnly Property Data As interfaceLimit
        Get
            If objData IsNot Nothing Then Return objData
            If tree.SelectedNode Is nodeAngle Then Return ctrlAngle.Data
            If TypeOf tree.SelectedNode?.Tag Is interfaceLimit Then Return DirectCast(tree.SelectedNode.Tag, interfaceLimit).Clone
            Return ctrlFixed.Data
        End Get
    End Property

    Public Sub New()
        Text = "PFD Limit"
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        Size = New Size(820, 540)
        Dim pnlButtons As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Bottom, .AutoSize = True}
        pnlButtons.Controls.AddRange(New Control() {btnCancel, btnOK})
        Controls.Add(pnl)
        Controls.Add(tree)
        Controls.Add(pnlButtons)
        Dim nodeCustom As New TreeNode("Custom Limits (User Specified)")
        nodeCustom.Nodes.AddRange({nodeFixed, nodeAngle})
        tree.Nodes.Add(nodeCustom)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>Only the two custom kinds; the limit opens in the control of its kind.</summary>
    Public Sub InitializeWithoutBuiltIn(ByVal lim As interfaceLimit)
        If TypeOf lim Is CustomAngleOfArrival Then
            ctrlAngle.Initialize(DirectCast(lim, CustomAngleOfArrival))
            ctrlFixed.Initialize(Nothing)
            tree.SelectedNode = nodeAngle
        Else
            ctrlFixed.Initialize(TryCast(lim, StandardFixed))
            ctrlAngle.Initialize(Nothing)
            tree.SelectedNode = nodeFixed
        End If
        tree.ExpandAll()
    End Sub

    ''' <summary>
    ''' The custom kinds and every built-in limit; the current limit is selected, a built-in one by
    ''' its name.
    ''' </summary>
    Public Sub Initialize(ByVal lim As interfaceLimit, ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData)
        objGroupV = vGroup
        objGroupI = iGroup
        Dim blnCustom As Boolean = lim Is Nothing OrElse lim.GetType Is GetType(StandardFixed) OrElse lim.GetType Is GetType(CustomAngleOfArrival)
        InitializeWithoutBuiltIn(If(blnCustom, lim, Nothing))
        Dim lst As New LimitList
        lst.PopulateDefaultList()
        tree.Nodes.AddRange(lst.ToNodes.ToArray)
        If Not blnCustom Then
            For Each n As TreeNode In tree.Nodes
                For Each c As TreeNode In n.Nodes
                    If c.Tag IsNot Nothing AndAlso c.Tag.GetType Is lim.GetType AndAlso DirectCast(c.Tag, interfaceLimit).Name = lim.Name Then tree.SelectedNode = c
                Next
            Next
        End If
        tree.SelectedNode?.EnsureVisible()
    End Sub

    Private Sub tree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tree.AfterSelect
        pnl.Controls.Clear()
        If e.Node Is nodeFixed Then
            pnl.Controls.Add(ctrlFixed)
        ElseIf e.Node Is nodeAngle Then
            pnl.Controls.Add(ctrlAngle)
        ElseIf TypeOf e.Node.Tag Is interfaceLimit Then
            Dim lim As interfaceLimit = DirectCast(e.Node.Tag, interfaceLimit)
            Dim strMessage As String = ""
            Try
                If lim.CanApply(objGroupV, objGroupI, strMessage) Then strMessage = "Applies to the current data."
            Catch ex As Exception
                strMessage = ex.Message
            End Try
            lblInfo.Text = lim.Name & vbCrLf & vbCrLf & lim.Description & vbCrLf & vbCrLf & strMessage
            pnl.Controls.Add(lblInfo)
        End If
        btnOK.Enabled = e.Node Is nodeFixed OrElse e.Node Is nodeAngle OrElse TypeOf e.Node.Tag Is interfaceLimit
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If tree.SelectedNode Is nodeAngle AndAlso ctrlAngle.IsError Then Return
        If tree.SelectedNode Is nodeFixed AndAlso ctrlFixed.IsError Then Return
        objData = Data
        DialogResult = DialogResult.OK
    End Sub
End Class
