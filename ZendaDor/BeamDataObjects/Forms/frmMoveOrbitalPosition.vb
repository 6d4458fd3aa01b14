''' <summary>
''' Lists what moving the orbital position does to each item of a beam before the move. Pass is
''' set when there is nothing to report, and the caller then moves without showing the dialog.
''' </summary>
Public Class frmMoveOrbitalPosition
    Inherits frmValueDialog

    Private ReadOnly lst As New ctrlMessageList With {.Size = New Size(520, 240)}

    Public ReadOnly Property Pass As Boolean
        Get
            Return lst.Data.Count = 0
        End Get
    End Property

    Public Sub New()
        Text = "Move Orbital Position"
        AddRow("The move will:", lst)
        lst.Width = 520
        lst.Initialize()
    End Sub

    Public Overloads Sub Initialize(ByVal node As TreeNode)
        AddMessages(node)
        lst.DrawList()
    End Sub

    ''' <summary>Coordination beams carry their diagrams along with nothing to report.</summary>
    Public Overloads Sub Initialize(ByVal lstBeam As List(Of gBeamData))
        lst.DrawList()
    End Sub

    Private Sub AddMessages(ByVal node As TreeNode)
        If TypeOf node.Tag Is ctrlBeamDataViewer.IBeamDataViewer Then
            Dim item = DirectCast(node.Tag, ctrlBeamDataViewer.IBeamDataViewer).MoveOrbitalLocationMessage(node)
            If item IsNot Nothing Then lst.AddItem(item.typ, item.strDescription, item.item, item.itemString)
        End If
        For Each child As TreeNode In node.Nodes
            AddMessages(child)
        Next
    End Sub
End Class
