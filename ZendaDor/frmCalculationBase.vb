''' <summary>
''' The dock form shared by the overall calculations (frmAppendix8_Overall_CaseI, _CaseII,
''' frmAppendix30B_A4_Aggregate): the input values in one property grid and the result worked out
''' from them in the other, recalculated on every edit.
''' </summary>
Public MustInherit Class frmCalculationBase
    Implements frmDockInterface

    Protected objInput As Object

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected MustOverride ReadOnly Property LicenceModule As ModuleStatus
    Protected MustOverride ReadOnly Property DataName As String
    ''' <summary>The input held by an init object of this form, or Nothing when obj is not one.</summary>
    Protected MustOverride Function InputFromInit(ByVal obj As Object) As Object
    Protected MustOverride Function ToInitObject(ByVal objData As Object) As Object
    ''' <summary>The property grid object of the result for the input.</summary>
    Public MustOverride Function Result(ByVal objData As Object) As Object

    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        objInput = InputFromInit(obj)
        If objInput Is Nothing Then
            ShowMessage("The initialization object associated with this calculation was not valid.")
        ElseIf LicenceModule.Available Then
            ShowMessage("")
            pgInput.SelectedObject = objInput
            DisplayResult()
            IsLocked = False
            IsInitialized = True
        Else
            ShowMessage("You do not have a valid licence to view this " & DataName & " data. Please check your licence details in the options.")
            IsLocked = True
        End If
    End Sub

    Private Sub ShowMessage(ByVal strMessage As String)
        lblCompatibility.Text = strMessage
        lblCompatibility.Visible = (strMessage <> "")
        splitMain.Visible = (strMessage = "")
    End Sub

    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        Return ToInitObject(objInput)
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        If IsLocked = LicenceModule.Available Then Initialize(SaveData)
    End Sub

    Private Sub DisplayResult()
        Try
            pgResult.SelectedObject = Result(objInput)
            groupResult.Text = "Result"
        Catch ex As Exception
            pgResult.SelectedObject = Nothing
            groupResult.Text = "Result (" & ex.Message & ")"
        End Try
    End Sub

    Private Sub pgInput_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles pgInput.PropertyValueChanged
        DisplayResult()
    End Sub
End Class
