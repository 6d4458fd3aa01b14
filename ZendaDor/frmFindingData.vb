''' <summary>
''' Edits a list of finding data in a dialog: Initialize stores the list and passes it with a title
''' to ctrlData, and each property change from ctrlData replaces the stored list with the event's
''' data, which callers read through Data. Window settings are loaded once the form is shown, and
''' saved only when it closes with OK and the close is not cancelled.
''' </summary>
Public Class frmFindingData

#Region "Members"
    Private _Data As List(Of Coordination.Data.cFindingData)
#End Region

#Region "Properties"
    Public ReadOnly Property Data() As List(Of Coordination.Data.cFindingData)
        Get
            Return _Data
        End Get
    End Property
#End Region

#Region "Methods"
    Public Sub Initialize(ByVal strTitle As String, ByVal objData As List(Of Coordination.Data.cFindingData))
        _Data = objData
        ctrlData.Initialize(strTitle, objData)
    End Sub
#End Region

#Region "Control"
    Private Sub ctrlData_PropertyValueChanged(ByVal sender As Object, _
                                      ByVal e As ctrlAnalysisData.ChangedEventArgs) Handles ctrlData.PropertyValueChanged
        If TypeOf (e.Data) Is List(Of Coordination.Data.cFindingData) Then
            _Data = CType(e.Data, List(Of Coordination.Data.cFindingData))
        Else
            ' A change whose payload is any other type leaves Data as Nothing, so callers must
            ' check for Nothing before use.
            _Data = Nothing
        End If
    End Sub
#End Region

#Region "Form Events"
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK AndAlso Not e.Cancel Then APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub
#End Region

End Class
