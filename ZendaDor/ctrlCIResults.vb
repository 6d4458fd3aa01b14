''' <summary>The C/I analysis results (frmAnalysis_*), listed by ctrlAnalysisResults.</summary>
Public Class ctrlCIResults
    Inherits ctrlAnalysisResults

    ''' <summary>
    ''' Fixed caption; the unit dB is part of the string.
    ''' </summary>
    Protected Overrides ReadOnly Property ValueName As String
        Get
            Return "C/I Margin (dB)"
        End Get
    End Property

    ''' <summary>
    ''' False: for C/I margins, a larger value is not the worse one.
    ''' </summary>
    Protected Overrides ReadOnly Property HigherIsWorse As Boolean
        Get
            Return False
        End Get
    End Property
End Class
