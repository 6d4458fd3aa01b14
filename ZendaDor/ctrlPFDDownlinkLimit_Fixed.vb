''' <summary>
''' Edits a fixed PFD downlink limit through four text boxes. Initialize loads the given data, or a
''' new instance for Nothing, into the boxes and then enables editing. After that, each text change
''' copies name and description into Data, parses PFD and reference bandwidth as Single, flags
''' unparsable boxes on the error provider, and raises DataChanged. IsError reads those flags back.
''' </summary>
Public Class ctrlPFDDownlinkLimit_Fixed

#Region "Variable Declarations"
    Public Data As PFD_Downlink_Limits.StandardFixed
    Public Shadows Event DataChanged As System.EventHandler
    ''' <summary>
    ''' Stays True until Initialize has filled the boxes, so those loading assignments neither
    ''' validate nor raise DataChanged.
    ''' </summary>
    Private blnInitializing As Boolean = True
#End Region

#Region "Properties"
    Public ReadOnly Property DataName() As String
        Get
            Return txtName.Text
        End Get
    End Property
    Public ReadOnly Property DataDescription() As String
        Get
            Return txtDescription.Text
        End Get
    End Property
    Public ReadOnly Property PFD() As Single
        Get
            ' Text like "abc" makes CType throw; ValidateData catches InvalidCastException and
            ' OverflowException from these getters.
            Return CType(txtPFD.Text, Single)
        End Get
    End Property
    Public ReadOnly Property ReferenceBW() As Single
        Get
            Return CType(txtRefBW.Text, Single)
        End Get
    End Property
#End Region

#Region "Public Methods"
    Public Sub Initialize(ByVal _data As PFD_Downlink_Limits.StandardFixed)
        If _data Is Nothing Then
            Data = New PFD_Downlink_Limits.StandardFixed
        Else
            Data = _data.Clone
        End If

        txtName.Text = Data.Name
        txtDescription.Text = Data.Description
        txtPFD.Text = Data.PFD.ToString
        txtRefBW.Text = Data.PFD_ReferenceBandwidth.ToString

        blnInitializing = False
    End Sub
    Public Function IsError() As Boolean
        ' An empty message means the box parsed on the last validation, so this is False until an
        ' edit fails.
        If (Me.err.GetError(Me.txtPFD) <> "") Then
            Return True
        ElseIf (Me.err.GetError(Me.txtRefBW) <> "") Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Protected Methods"
    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub
#End Region

#Region "Private Methods"
    Private Sub ValidateData()
        Data.Name = DataName
        Data.Description = DataDescription

        '1. PFD
        Me.err.SetError(Me.txtPFD, "")
        ' If parsing fails, Data.PFD keeps its previous value while the error is shown.
        Try
            Data.PFD = Me.PFD
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Me.err.SetError(Me.txtPFD, "Unable to convert '" & txtPFD.Text & "' to numeric data.")
        End Try

        '2. Reference Bandwidth
        Me.err.SetError(Me.txtRefBW, "")
        Try
            Data.PFD_ReferenceBandwidth = Me.ReferenceBW
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Me.err.SetError(Me.txtRefBW, "Unable to convert '" & txtRefBW.Text & "' to numeric data.")
        End Try
    End Sub
#End Region

#Region "Event Methods"
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, _
        txtDescription.TextChanged, txtPFD.TextChanged, txtRefBW.TextChanged
        ' Without this guard, Initialize's assignments would write to Data mid-load and fire
        ' DataChanged.
        If blnInitializing = True Then Exit Sub
        ValidateData()
        OnDataChanged()
    End Sub
#End Region

End Class
