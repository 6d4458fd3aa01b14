' A dialog that collects a new notice's ID, administration, notification reason, network name and
' orbital location. Initialize must be called first to store the IDs already in use and prefill
' the controls from a bNoticeData. Each edit then reruns ValidateData, which sets per-control
' messages on err and enables btnOK only when none remain. Callers read the entered values through
' the read-only properties, and an OK close is cancelled while any message is set.
Imports ZendaDor.GlobalStructures
Imports ZendaDor.BeamDataObjects

Public Class frmAddNotice

    ''' <summary>
    ''' IDs already taken; Initialize replaces this with the caller's list, and ValidateData rejects
    ''' any ID found in it.
    ''' </summary>
    Private lstNoticeID As New List(Of Integer)

    Public Sub Initialize(ByVal lstNtcID As List(Of Integer), ByVal obj As bNoticeData)

        lstNoticeID = lstNtcID

        txtNoticeID.Text = obj.NoticeID.ToString
        txtNetworkName.Text = obj.NetworkName
        txtOrbitalLocation.Text = (obj.OrbitalPosition).ToString

        ' The combo's item order mirrors these codes, and NotificationReason reads the first
        ' character of the selected item back; an unknown code falls back to the same index as
        ' "C".
        Select Case obj.NotificationReason
            Case "A" : cmbNtfRsn.SelectedIndex = 0
            Case "B" : cmbNtfRsn.SelectedIndex = 1
            Case "C" : cmbNtfRsn.SelectedIndex = 2
            Case "N" : cmbNtfRsn.SelectedIndex = 3
            Case "P" : cmbNtfRsn.SelectedIndex = 4
            Case Else : cmbNtfRsn.SelectedIndex = 2
        End Select

        cmbAdmin.Items.Clear()
        If ITU_REFDB_ADM IsNot Nothing Then
            Dim ADMs As New List(Of String)
            For Each row As DataRow In ITU_REFDB_ADM.DT.Rows
                ADMs.Add(row.Field(Of String)("adm"))
            Next
            cmbAdmin.Items.AddRange(ADMs.ToArray)
        End If

        ' An empty administration selects the first loaded entry, while a non-empty one missing
        ' from the list leaves the cleared combo without a selection.
        If obj.Admin = "" Then
            If cmbAdmin.Items.Count > 0 Then cmbAdmin.SelectedIndex = 0
        Else
            If cmbAdmin.Items.Contains(obj.Admin) Then
                cmbAdmin.SelectedIndex = cmbAdmin.Items.IndexOf(obj.Admin)
            End If
        End If

    End Sub

    Public ReadOnly Property NoticeID() As Integer
        Get
            Try
                ' Non-numeric text raises InvalidCastException and out-of-range text raises
                ' OverflowException; ValidateData catches both.
                Return CInt(txtNoticeID.Text)
            Catch ex As InvalidCastException
                Throw
            End Try
        End Get
    End Property

    Public ReadOnly Property Admin() As String
        Get
            Return cmbAdmin.Text
        End Get
    End Property

    Public ReadOnly Property NotificationReason() As String
        Get
            Return cmbNtfRsn.SelectedItem.ToString.Substring(0, 1)
        End Get
    End Property

    Public ReadOnly Property NetworkName() As String
        Get
            Return txtNetworkName.Text.ToUpper
        End Get
    End Property

    Public ReadOnly Property OrbitalLocation() As Single
        Get
            Try
                ' The entered value is normalised, so typing 200 returns -160.
                Return Correct(CSng(txtOrbitalLocation.Text))
            Catch ex As InvalidCastException
                Throw
            End Try
        End Get
    End Property

    Private Sub ValidateData()

        ' Each check clears its control's message first, so a corrected field loses its old error.
        err.SetError(txtNoticeID, "")
        Dim intNoticeID As Integer
        Try
            intNoticeID = NoticeID
            If lstNoticeID.Contains(intNoticeID) Then
                err.SetError(txtNoticeID, "The Notice ID specified is already included in this database. Please choose a Notice ID that does not already exist.")
            End If
        Catch ex As InvalidCastException
            err.SetError(txtNoticeID, "Unable to convert '" & txtNoticeID.Text & "' to a Notice ID.")
        Catch ex As OverflowException
            err.SetError(txtNoticeID, "Unable to convert '" & txtNoticeID.Text & "' to a Notice ID.")
        End Try

        err.SetError(cmbAdmin, "")
        If cmbAdmin.Text.Length > 3 Then
            err.SetError(cmbAdmin, "Administration must be three characters or less.")
        End If

        err.SetError(txtNetworkName, "")
        If txtNetworkName.Text.Length > 20 Then
            err.SetError(txtNetworkName, "Network Name must be twenty characters or less.")
        End If

        err.SetError(txtOrbitalLocation, "")
        Dim sngOrbLoc As Single
        Try
            ' The value is discarded; the call only tests whether the text converts.
            sngOrbLoc = OrbitalLocation
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            err.SetError(txtOrbitalLocation, "Unable to convert '" & txtOrbitalLocation.Text & "' to an orbital location.")
        End Try

        ' btnOK follows IsError, so it stays disabled until every field passes.
        btnOK.Enabled = Not IsError()

    End Sub

    Private Function IsError() As Boolean
        If err.GetError(txtNoticeID) <> "" Then Return True
        If err.GetError(cmbAdmin) <> "" Then Return True
        If err.GetError(txtNetworkName) <> "" Then Return True
        If err.GetError(txtOrbitalLocation) <> "" Then Return True
        Return False
    End Function

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            ' Blocks an OK close while any error remains, and saves the form settings only when
            ' the close goes ahead.
            e.Cancel = IsError()
            If Not e.Cancel Then Call Main.APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        End If
    End Sub

    ''' <summary>
    ''' cmbAdmin is handled here too, so the administration check reruns when any of these fields
    ''' changes.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoticeID.TextChanged, txtOrbitalLocation.TextChanged, txtNetworkName.TextChanged, cmbAdmin.TextChanged
        Call ValidateData()
    End Sub

    ''' <summary>
    ''' Maps any angle into -180 to 180: Mod keeps the sign, so -200 stays -200 and becomes 160, 190
    ''' becomes -170, and 540 reduces to 180 and is kept.
    ''' </summary>
    Private Function Correct(ByVal x As Single) As Single
        'corrects an orbital position that is < -180 or > 180.
        x = x Mod 360.0!
        If x < -180 Then x += 360
        If x > 180 Then x -= 360
        Return x
    End Function


End Class
