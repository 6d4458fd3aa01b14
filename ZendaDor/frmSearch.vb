' A dialog for building a search on one schema: the user picks output fields and criteria, and the
' result comes back as a Search. Initialize must run first. It hides the output or criteria panel
' as the flags ask, loads any given search into the two editors and sets whether OK is enabled. A
' tree selection goes to both editors, and each editor change checks the data again to switch OK
' on or off. Window layout is loaded when the form is shown and saved when it closes.
Imports System.Windows.Forms
Imports ZendaDor.SQL
Imports System.Drawing
Partial Public Class frmSearch

#Region "Properties"
    ''' <summary>
    ''' Each read builds a new Search from the editors' current state, so the object passed to
    ''' Initialize is replaced rather than changed; a hidden section is left as a new Search has it.
    ''' </summary>
    Public ReadOnly Property Data As Search
        Get
            RetrieveData()
            Return _Data
        End Get
    End Property
#End Region

#Region "Member Variables"
    Dim _Data As Search
    Dim ShowOutput As Boolean = True
    Dim ShowCriteria As Boolean = True
    Dim AllowPrompt As Boolean = True
#End Region

#Region "Initialization"
    Public Sub Initialize(strSchemaKey As String, Optional objSearch As Search = Nothing, Optional blnEditSearchData As Boolean = False, Optional blnShowOutput As Boolean = True, Optional blnShowCriteria As Boolean = True, Optional blnAllowPrompt As Boolean = True)

        ShowOutput = blnShowOutput
        ShowCriteria = blnShowCriteria
        AllowPrompt = blnAllowPrompt

        splitRight.Panel1Collapsed = Not ShowOutput
        splitRight.Panel2Collapsed = Not ShowCriteria

        ' The same schema key picks the tree's schema and the schema handed to the output editor.
        treeSearch.Initialize(strSchemaKey, False)

        _Data = objSearch

        Dim sc As SQL.Schema = Main.SCHEMAS(strSchemaKey)
        If _Data IsNot Nothing Then
            If ShowOutput Then ctrlOutput.Initialize(_Data.Output, sc)
            If ShowCriteria Then ctrlCriteria.Initialize(_Data.Criteria, True)
        Else
            If ShowOutput Then ctrlOutput.Initialize(Nothing, sc)
            If ShowCriteria Then ctrlCriteria.Initialize(Nothing, True)
        End If
        ' This is set even when the criteria panel is hidden.
        ctrlCriteria.AllowPrompt = AllowPrompt

        If blnEditSearchData Then
            Me.Text = "Edit Search Data"
            btnSave.Visible = True
        End If

        btnOK.Enabled = ValidateData()

    End Sub
    Private Sub RetrieveData()

        _Data = New Search
        If ShowOutput Then _Data.Output = ctrlOutput.Data
        If ShowCriteria Then _Data.Criteria = ctrlCriteria.Data

    End Sub
    ''' <summary>
    ''' The empty string means valid. Output is checked first and criteria only if output passes; a
    ''' hidden section counts as valid.
    ''' </summary>
    Private Function ValidateData() As Boolean

        Dim strError As String = ""
        If ShowOutput Then strError = ctrlOutput.ValidateData()
        If strError = "" Then
            If ShowCriteria Then strError = ctrlCriteria.ValidateData()
            Return strError = ""
        Else
            Return False
        End If

    End Function
#End Region

#Region "Events"
    Private Sub ctrl_DataChanged(sender As Object, e As EventArgs) Handles ctrlOutput.DataChanged, ctrlCriteria.DataChanged
        btnOK.Enabled = ValidateData()
    End Sub
    ''' <summary>
    ''' Both editors get the node even when their panel is hidden.
    ''' </summary>
    Private Sub treeSearch_AfterSelect(sender As Object, e As ctrlSearchTree.NodeEventArgs) Handles treeSearch.AfterSelect
        ctrlOutput.nodeSearch = e.node
        ctrlCriteria.nodeSearch = e.node
    End Sub
    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Main.APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub
    Private Sub frmSearch_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Main.APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub
#End Region

End Class
