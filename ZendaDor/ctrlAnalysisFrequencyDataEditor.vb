' Edits a list of centre frequencies in MHz that share one bandwidth in kHz, and plots them as
' channels. Initialize works on a clone of the given Frequencies, then fills the tree, the
' bandwidth box and the plot. After that, a valid bandwidth change, a committed node label or a
' removal rebuilds Data from the form in CreateDataFromForm, which raises PropertyValueChanged,
' and then redraws the plot. The blnInitializing flag stops that rebuild while the form is being
' filled, so loading raises no change event.
Imports System.ComponentModel

Public Class ctrlAnalysisFrequencyDataEditor
    Private Data As Frequencies
    Public blnEditable As Boolean = True
    ''' <summary>
    ''' True until Initialize finishes; while it is set, the text and label handlers skip rebuilding
    ''' Data from the form.
    ''' </summary>
    Private blnInitializing As Boolean = True

#Region "Events"
    Public Event PropertyValueChanged As EventHandler(Of ctrlAnalysisData.ChangedEventArgs)
#End Region

#Region "Public Methods"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub Initialize(strTitle As String, obj As Frequencies)

        blnInitializing = True
        Me.group.Text = strTitle

        Me.Data = obj.Clone
        Me.txtBandwidth.Enabled = blnEditable
        Me.tree.Enabled = blnEditable

        PopulateForm()
        blnInitializing = False
    End Sub
#End Region

#Region "Events"
    Protected Overridable Sub OnPropertyValueChanged(e As ctrlAnalysisData.ChangedEventArgs)
        RaiseEvent PropertyValueChanged(Me, e)
    End Sub
#End Region

#Region "Private Methods"
    Private Function IsError() As Boolean
        ' A non-empty message on txtBandwidth, set by its TextChanged handler, marks the bandwidth
        ' as not numeric.
        If err.GetError(Me.txtBandwidth) <> "" Then Return True
        Return False
    End Function
    Private Sub PopulateForm()

        Dim obj As Frequencies = Me.Data

        ' Populate Tree
        Me.tree.Nodes.Clear()
        For Each f In Me.Data.Data
            tree.Nodes.Add(f.Assigned(Frequency.enumType.MHz).ToString)
        Next

        ' ---- Populate Properties
        If Me.Data.Data.Count > 0 Then
            ' Only the first entry's bandwidth is shown because the form holds one bandwidth for
            ' all entries, so differing bandwidths become this one on the next rebuild.
            Me.txtBandwidth.Text = Me.Data.Data(0).Bandwidth(Frequency.enumType.kHz).ToString
        Else
            Me.txtBandwidth.Text = 0.ToString
        End If

        ' Display in GRAPH
        DisplayDataInPlot()
        UpdateButtons()

    End Sub
    ''' <summary>
    ''' Discards Data and rebuilds it from the tree; if the bandwidth does not parse, Data stays
    ''' empty, and nodes whose text does not parse are skipped, yet the event is still raised.
    ''' </summary>
    Private Sub CreateDataFromForm()
        Me.Data.Data.Clear()
        Dim bw As Double
        If Double.TryParse(txtBandwidth.Text, bw) Then

            For Each node As TreeNode In Me.tree.Nodes
                Dim f As Double

                If Double.TryParse(node.Text, f) Then ' In Mhz
                    ' Node text is a centre in MHz and bandwidth is in kHz, giving edges in Hz:
                    ' 100 MHz with 36 kHz gives 99,982,000 and 100,018,000.
                    Dim flow As Int64 = (f * 1000000) - (bw * 1000 / 2)
                    Dim fhigh As Int64 = (f * 1000000) + (bw * 1000 / 2)

                    Me.Data.Data.Add(New Frequency(flow, fhigh))
                End If
            Next
        End If

        OnPropertyValueChanged(New ctrlAnalysisData.ChangedEventArgs(Me.Data, "Frequency Data Change"))
    End Sub
    Private Sub DisplayDataInPlot()
        ' During Initialize the cloned data is plotted as it is, without rebuilding it from the
        ' form.
        If Not Me.blnInitializing Then CreateDataFromForm()

        ' An invalid bandwidth or an empty list leaves the plot blank.
        If Me.IsError OrElse Me.Data.Data.Count = 0 Then
            Me.freqPlot.Clear()

            Return
        End If

        Me.freqPlot.Clear()
        ' 1) Create a Channel List
        Dim lst As New List(Of ctrlFreqPlot.Transponder)
        For Each f As Frequency In Me.Data.Data
            Dim trans As ctrlFreqPlot.Transponder = New ctrlFreqPlot.Transponder("", f, ITUAPI.GIMS.Direction.Downlink)
            trans.blnShowName = False
            trans.blnShowDirection = False
            lst.Add(trans)
        Next

        ' 3) Add the list into the graph
        Dim diag As New ctrlFreqPlot.Diagram("Add Transponder Set", lst)
        diag.blnShowTitle = False
        Me.freqPlot.Data.Add(diag)

        ' Pads the view by dividing the minimum and multiplying the maximum by 1.1, so 100 to 200
        ' MHz shows about 90.9 to 220 MHz.
        Me.freqPlot.ViewRange = New Frequency((Me.Data.Minimum(Frequency.enumType.MHz) / 1.1).ToString, (Me.Data.Maximum(Frequency.enumType.MHz) * 1.1).ToString, Frequency.enumType.MHz)
        Me.freqPlot.Invalidate()

    End Sub
    Private Sub UpdateButtons()
        Me.btnRemove.Enabled = Me.blnEditable AndAlso Not tree.SelectedNode Is Nothing
        Me.btnAdd.Enabled = Me.blnEditable AndAlso err.GetError(Me.txtBandwidth) = ""
    End Sub

#End Region

#Region "Form Events"
    Private Sub txtBandwidth_TextChanged(sender As Object, e As EventArgs) Handles txtBandwidth.TextChanged
        err.SetError(Me.txtBandwidth, "")
        Try
            ' The implicit string conversion throws on non-numeric text, which sets the error
            ' below; that disables Add and blanks the plot.
            Dim d As Single = txtBandwidth.Text
            If Not blnInitializing Then DisplayDataInPlot()
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            err.SetError(Me.txtBandwidth, "Unable to convert '" & Me.txtBandwidth.Text & "' to numeric data.")
        Finally
            UpdateButtons()
        End Try
    End Sub
    Private Sub tree_AfterLabelEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tree.AfterLabelEdit
        ' A Nothing label means the user left the edit without changing the text.
        If e.Label Is Nothing Then
            e.CancelEdit = True
        Else
            Dim MyFloat As Single
            'Test for the validity of the node label. 
            If Single.TryParse(e.Label, MyFloat) Then
                e.Node.Text = e.Label
                If Not blnInitializing Then DisplayDataInPlot()
            Else
                ' Cancel the edit and leave the node in edit mode. 
                e.CancelEdit = True
                e.Node.BeginEdit()
            End If
        End If
    End Sub
    Private Sub tree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tree.AfterSelect
        UpdateButtons()
    End Sub
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' The new node starts at "0" and opens for editing at once; the plot updates only when
        ' AfterLabelEdit commits the label.
        Dim n As New TreeNode("0")
        tree.Nodes.Add(n)
        tree.SelectedNode = n
        n.BeginEdit()
    End Sub
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        ' Remove is enabled only when a node is selected, so SelectedNode is set here.
        Me.tree.SelectedNode.Remove()
        UpdateButtons()
        DisplayDataInPlot()
    End Sub
#End Region

End Class
