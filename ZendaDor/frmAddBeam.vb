' Dialog for entering a beam name and direction, rejecting any combination already present in the
' network. Initialize must run first: it stores the existing beam keys in upper case and then
' fills the controls, and setting those controls already triggers validation. Each edit to the
' name or direction rebuilds a key and checks it against that list. The OK button is enabled only
' when no error is shown, and closing with OK is blocked while an error remains.
Imports ITUAPI.GIMS
Public Class frmAddBeam

    Private lstBeams As New List(Of String)

    Public ReadOnly Property Direction() As ITUAPI.GIMS.Direction
        Get

            ' Index 0 is Downlink and 1 is Uplink; any other index, such as -1 with nothing
            ' selected, falls back to Downlink.
            Select Case cmbDirection.SelectedIndex
                Case 0
                    Return ITUAPI.GIMS.Direction.Downlink
                Case 1
                    Return ITUAPI.GIMS.Direction.Uplink
                Case Else
                    Return ITUAPI.GIMS.Direction.Downlink
            End Select

        End Get
    End Property

    Public ReadOnly Property BeamName() As String
        Get
            Return txtBeamName.Text.ToUpper
        End Get
    End Property

    Public Sub Initialize(ByVal lstBeamNames As List(Of String), ByVal obj As BeamDataObjects.bBeamData)
        ' Cleared so that a repeated Initialize call does not keep keys from an earlier call.
        Me.lstBeams.Clear()
        For Each beam As String In lstBeamNames
            Me.lstBeams.Add(beam.ToUpper)
        Next
        Select Case obj.Direction
            Case ITUAPI.GIMS.Direction.Downlink
                cmbDirection.SelectedIndex = 0
            Case ITUAPI.GIMS.Direction.Uplink
                cmbDirection.SelectedIndex = 1
            Case Else
                cmbDirection.SelectedIndex = 0
        End Select
        Me.txtBeamName.Text = obj.Name

    End Sub
    Private Sub ValidateData()

        Me.err.SetError(Me.txtBeamName, "")

        ' Both sides are upper-cased, so the comparison ignores case. The duplicate check runs
        ' first, so a duplicate name longer than eight characters shows only the duplicate
        ' message.
        If Me.lstBeams.Contains(New BeamDataObjects.bBeamData(Me.BeamName, Me.Direction, 0, True).ToKey.ToUpper) = True Then
            Me.err.SetError(Me.txtBeamName, "The Beam specified is already included in this network. Please choose a beam name and/or direction that does not already exist.")
        ElseIf Me.txtBeamName.Text.Length > 8 Then
            Me.err.SetError(Me.txtBeamName, "Beam Name must be eight characters or less.")
        End If

        Me.btnOK.Enabled = Not Me.IsError

    End Sub
    Private Function IsError() As Boolean
        If Me.err.GetError(Me.txtBeamName) <> "" Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)

    End Sub
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Me.DialogResult = Windows.Forms.DialogResult.OK Then

            ' Cancelling keeps the dialog open, and window settings are saved only after an
            ' accepted OK.
            e.Cancel = Me.IsError

            If e.Cancel = False Then

                APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Also handles direction changes, because the duplicate key depends on both the name and the
    ''' direction.
    ''' </summary>
    Private Sub txtBeamName_TextChanged(sender As Object, e As EventArgs) Handles txtBeamName.TextChanged, cmbDirection.SelectedIndexChanged
        Me.ValidateData()
    End Sub
End Class
