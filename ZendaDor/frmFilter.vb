''' <summary>
''' Edits one Filter in a dialog. Initialize titles the form, sets _Data from a clone of the given
''' filter or from a new filter whose source is Both, and shows it. DisplayData maps the data source
''' to combo index 0 Victim, 1 Interferer, 2 Both and loads the scope editor. Reading Data maps the
''' index back and takes the scope from ctrlScope, so Initialize must run first.
''' </summary>
Public Class frmFilter
#Region "Local variable(s)"
    Private _Data As Filter
#End Region

#Region "Propertie(s)"
    Public Property Data() As Filter
        Get
            ' Any index outside 0 to 2, such as -1 for no selection, leaves objDataSource at its
            ' previous value.
            Select Case cmbType.SelectedIndex
                Case 0
                    _Data.objDataSource = enumDataSource.Victim
                Case 1
                    _Data.objDataSource = enumDataSource.Interferer
                Case 2
                    _Data.objDataSource = enumDataSource.Both
            End Select
            _Data.objScope = Me.ctrlScope.Data
            Return _Data
        End Get
        Set(ByVal value As Filter)
            _Data = value
        End Set
    End Property
#End Region

#Region "Public Sub and Function"
    Public Sub Initialize(ByVal obj As Filter)
        If obj Is Nothing Then
            ' Nothing means add mode: the title says so and the source defaults to Both.
            Me.Text = "Add Filter"
            obj = New Filter
            obj.objDataSource = enumDataSource.Both
        Else
            ' Edit mode shows the filter's Name in the title, for example "Edit 'X' Filter".
            Me.Text = "Edit '" & obj.Name & "' Filter"
        End If
        _Data = obj.Clone
        Me.DisplayData()
    End Sub
#End Region

#Region "Private Sub and Function"
    Private Sub DisplayData()
        ' A source value outside these three cases leaves the combo selection unchanged.
        Select Case _Data.objDataSource
            Case enumDataSource.Both
                cmbType.SelectedIndex = 2
            Case enumDataSource.Interferer
                cmbType.SelectedIndex = 1
            Case enumDataSource.Victim
                cmbType.SelectedIndex = 0
        End Select
        Me.ctrlScope.Initialize(_Data.objScope)
    End Sub
#End Region

#Region "Events Handler"
    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Application settings
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves layout only on an uncancelled OK close.
        If (Me.DialogResult = Windows.Forms.DialogResult.OK) AndAlso (e.Cancel = False) Then
            ' Application settings
            APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
        End If
    End Sub
#End Region
End Class
