''' <summary>
''' Contract for forms that return data, take an Object, and refresh licence.
''' </summary>
Public Interface frmDockInterface

    Function SaveData() As Object
    Sub Initialize(obj As Object)

    Sub UpdateLicence()
End Interface
