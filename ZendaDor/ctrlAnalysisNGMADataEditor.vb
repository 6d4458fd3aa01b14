' Edits a list of cNGMAData items in a tree plus a group of text boxes. Initialize builds a
' private working list from the caller's items, and PopulateForm shows one tree node per item with
' that item in the node's Tag. Selecting a node fills the text boxes; an edit in a box is parsed
' and written into the selected node's item. CreateDataFromForm then rebuilds the list in tree
' order, renumbers NGMAID from 1 and raises PropertyValueChanged. blnInitializing must be True
' while boxes are filled by code, so their handlers do not write back.
Option Explicit On
Option Strict On

Public Class ctrlAnalysisNGMADataEditor

    'Used to track the object to edit
    Private Data As List(Of Coordination.Data.cNGMAData)

#Region " Events "
    Public Event PropertyValueChanged As EventHandler(Of ctrlAnalysisData.ChangedEventArgs)
#End Region

#Region " Methods "
    ''' <summary>
    ''' A Nothing list gives an empty working list. The edit group stays hidden until a node is
    ''' selected.
    ''' </summary>
    Public Sub Initialize(strTitle As String, obj As List(Of Coordination.Data.cNGMAData))
        group.Text = strTitle
        groupNGMA.Visible = False
        If obj Is Nothing Then
            Data = New List(Of Coordination.Data.cNGMAData)
        Else
            Data = New List(Of Coordination.Data.cNGMAData)
            For nPtr = 0 To obj.Count - 1
                Data.Add(obj(nPtr).Clone)
            Next
        End If
        PopulateForm()
    End Sub

    Protected Overridable Sub OnPropertyValueChanged(e As ctrlAnalysisData.ChangedEventArgs)
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Starts True, so TextChanged events before the first DisplayNGMAData of a real item are
    ''' ignored; only that method clears it.
    ''' </summary>
    Private blnInitializing As Boolean = True
#End Region

#Region " Display Data "

    Private Sub PopulateForm()
        If Me.Data Is Nothing Then Exit Sub

        'Populate the tree
        Me.tree.Nodes.Clear()
        For Each nodeData As Coordination.Data.cNGMAData In Me.Data
            Me.tree.Nodes.Add(nodeData.ToString).Tag = nodeData
        Next
        ' Setting SelectedNode raises AfterSelect, which shows the first item's values.
        If Me.tree.Nodes.Count > 0 Then Me.tree.SelectedNode = Me.tree.Nodes(0)

        'Update the buttons
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Rebuilds Data from the tree's current order and numbers each item by position. For example,
    ''' three nodes get NGMAIDs 1, 2 and 3; after the middle one is removed, the former third
    ''' becomes 2. Nodes whose Tag is not cNGMAData are skipped and use no number. The event carries
    ''' Me.Data itself, the list this control keeps changing.
    ''' </summary>
    Private Sub CreateDataFromForm()
        Me.Data.Clear()

        'Recreate the list of NGMA Data objects based on the tree
        Dim nCnt As Integer = 1
        For Each node As TreeNode In Me.tree.Nodes
            If TypeOf node.Tag Is Coordination.Data.cNGMAData Then
                With DirectCast(node.Tag, Coordination.Data.cNGMAData)
                    .NGMAID = nCnt
                    Me.Data.Add(DirectCast(node.Tag, Coordination.Data.cNGMAData))
                    nCnt += 1
                End With
            End If
        Next

        Me.OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, "NGMA Data Change"))
    End Sub

    Private Sub UpdateButtons()
        ' Remove needs a selected node; Add is always allowed.
        Me.btnRemove.Enabled = (Me.tree.SelectedNode IsNot Nothing)
        Me.btnAdd.Enabled = True
    End Sub

    ''' <summary>
    ''' Passing Nothing only hides the group and leaves blnInitializing and the box contents
    ''' unchanged.
    ''' </summary>
    Private Sub DisplayNGMAData(obj As Coordination.Data.cNGMAData)
        If obj IsNot Nothing Then
            blnInitializing = True
            Me.txtStrapID_From.Text = obj.StrapID_From.ToString
            Me.txtStrapID_To.Text = obj.StrapID_To.ToString
            Me.txtNoiseLow.Text = obj.NoiseTemperature_Low.ToString
            Me.txtGainLow.Text = obj.Gain_Low.ToString
            Me.txtNoiseHigh.Text = obj.NoiseTemperature_High.ToString
            Me.txtGainHigh.Text = obj.Gain_High.ToString
            Me.txtESName.Text = obj.EarthStationName
            blnInitializing = False

        End If
        ' Setting the text boxes above fires their TextChanged handlers, which return without
        ' writing values back while blnInitializing is set.
        Me.groupNGMA.Visible = (obj IsNot Nothing)
    End Sub

#End Region

#Region " Events "
    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        UpdateNode(e.Node)
    End Sub

    Private Sub UpdateNode(node As TreeNode)
        'Update the display given the selected tree node
        If node IsNot Nothing AndAlso TypeOf node.Tag Is Coordination.Data.cNGMAData Then
            DisplayNGMAData(DirectCast(node.Tag, Coordination.Data.cNGMAData))
        Else
            DisplayNGMAData(Nothing)
        End If

        UpdateButtons()
    End Sub

    Private Sub txtESName_TextChanged(sender As Object, e As System.EventArgs) Handles txtESName.TextChanged
        If blnInitializing Then Exit Sub
        ' Writes the name into the selected node's item, then rebuilds and republishes the whole
        ' list.
        If TypeOf Me.tree.SelectedNode.Tag Is Coordination.Data.cNGMAData Then
            DirectCast(Me.tree.SelectedNode.Tag, Coordination.Data.cNGMAData).EarthStationName = Me.txtESName.Text
            CreateDataFromForm()
        End If
    End Sub

    ''' <summary>
    ''' Shared by the four integer boxes; it picks the field by matching the sender's Name. The
    ''' error mark is cleared before the blnInitializing check, so loading a new item also clears
    ''' old errors. Text such as "12a" fails TryParse, sets an error message and leaves the item
    ''' unchanged.
    ''' </summary>
    Private Sub txtStrapNoise_TextChanged(sender As Object, e As System.EventArgs) Handles txtStrapID_From.TextChanged, txtStrapID_To.TextChanged, txtNoiseLow.TextChanged, txtNoiseHigh.TextChanged
        If TypeOf sender Is TextBox Then
            Dim txt As TextBox = DirectCast(sender, TextBox)
            Me.err.SetError(txt, "")
            If blnInitializing Then Exit Sub
            Dim intValue As Integer
            If Integer.TryParse(txt.Text, intValue) = True Then

                If TypeOf Me.tree.SelectedNode.Tag Is Coordination.Data.cNGMAData Then
                    Select Case txt.Name
                        Case Me.txtStrapID_From.Name
                            DirectCast(Me.tree.SelectedNode.Tag, Coordination.Data.cNGMAData).StrapID_From = intValue
                        Case Me.txtStrapID_To.Name
                            DirectCast(Me.tree.SelectedNode.Tag, Coordination.Data.cNGMAData).StrapID_To = intValue
                        Case Me.txtNoiseLow.Name
                            DirectCast(Me.tree.SelectedNode.Tag, Coordination.Data.cNGMAData).NoiseTemperature_Low = intValue
                        Case Me.txtNoiseHigh.Name
                            DirectCast(Me.tree.SelectedNode.Tag, Coordination.Data.cNGMAData).NoiseTemperature_High = intValue
                    End Select
                    CreateDataFromForm()
                End If
            Else
                Me.err.SetError(txt, "Unable to convert '" & txt.Text & "' to numeric data.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the integer handler, but it parses Single for the two gain fields; for
    ''' example, "3.5" is stored as 3.5.
    ''' </summary>
    Private Sub txtGain_TextChanged(sender As Object, e As System.EventArgs) Handles txtGainLow.TextChanged, txtGainHigh.TextChanged
        If TypeOf sender Is TextBox Then
            Dim txt As TextBox = DirectCast(sender, TextBox)
            Me.err.SetError(txt, "")
            If blnInitializing Then Exit Sub
            Dim sngValue As Single
            If Single.TryParse(txt.Text, sngValue) = True Then

                If TypeOf Me.tree.SelectedNode.Tag Is Coordination.Data.cNGMAData Then
                    Select Case txt.Name
                        Case Me.txtGainLow.Name
                            DirectCast(Me.tree.SelectedNode.Tag, Coordination.Data.cNGMAData).Gain_Low = sngValue
                        Case Me.txtGainHigh.Name
                            DirectCast(Me.tree.SelectedNode.Tag, Coordination.Data.cNGMAData).Gain_High = sngValue
                    End Select
                    CreateDataFromForm()
                End If
            Else
                Me.err.SetError(txt, "Unable to convert '" & txt.Text & "' to numeric data.")
            End If
        End If
    End Sub

    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        ' The label is the count plus one, so it matches the NGMAID that CreateDataFromForm gives
        ' a node added at the end.
        Dim node As New TreeNode((Me.tree.Nodes.Count + 1).ToString())
        node.Tag = New Coordination.Data.cNGMAData
        Me.tree.Focus()
        Me.tree.Nodes.Add(node)
        ' Selecting the new node raises AfterSelect, which shows the new item's values.
        Me.tree.SelectedNode = node
        CreateDataFromForm()
        UpdateButtons()
    End Sub

    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        Me.tree.Focus()
        Me.tree.SelectedNode.Remove()

        'change number of remaining units
        Dim nCnt As Integer = 1
        ' Relabels the nodes 1..n so the labels match the NGMAIDs that CreateDataFromForm assigns
        ' next.
        For Each node As TreeNode In Me.tree.Nodes
            node.Text = nCnt.ToString()
            nCnt += 1
        Next

        ' Refreshes the boxes for whichever node is selected now, or hides the group if none is.
        UpdateNode(Me.tree.SelectedNode)
        CreateDataFromForm()
    End Sub
#End Region

End Class
