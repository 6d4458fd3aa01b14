Namespace IFIC_Processing

    ''' <summary>
    ''' What frmIFICProcessingSetup returns and frmIFICProcessing keeps: the IFIC, its three
    ''' databases (any of them may be Nothing) and the template.
    ''' </summary>
    <Serializable()> Public Class IFICSetupData
        Public IFICData As IFICInformation
        Public IFICDatabase As DatabaseData
        Public SPSDatabase As DatabaseData
        Public AP30BDatabase As DatabaseData
        Public Template As IFICTemplate

        Public Function Clone() As IFICSetupData
            Dim objNew As New IFICSetupData
            With objNew
                .IFICData = IFICData
                If IFICDatabase IsNot Nothing Then .IFICDatabase = IFICDatabase.Clone
                If SPSDatabase IsNot Nothing Then .SPSDatabase = SPSDatabase.Clone
                If AP30BDatabase IsNot Nothing Then .AP30BDatabase = AP30BDatabase.Clone
                If Template IsNot Nothing Then .Template = Template.Clone
            End With
            Return objNew
        End Function
    End Class

    ''' <summary>
    ''' One IFIC circular from the SNL Part-B publication table: its number (wic_no) and date (d_wic).
    ''' Two are equal when their numbers are.
    ''' </summary>
    <Serializable()> Public Class IFICInformation
        Public Number As Integer
        Public IFICDate As Date

        Public Sub New(row As DataRow)
            Number = CInt(row("wic_no"))
            If Not IsDBNull(row("d_wic")) Then IFICDate = CDate(row("d_wic"))
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is IFICInformation AndAlso DirectCast(obj, IFICInformation).Number = Number
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Number
        End Function

        Public Overrides Function ToString() As String
            Return "IFIC " & Number
        End Function
    End Class

End Namespace
