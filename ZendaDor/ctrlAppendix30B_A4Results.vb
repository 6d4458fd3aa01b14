''' <summary>The Appendix 30B Annex 4 analysis results (frmAnalysis_*), listed by ctrlAnalysisResults.</summary>
Public Class ctrlAppendix30B_A4Results
    Inherits ctrlAnalysisResults

    Protected Overrides ReadOnly Property ValueName As String
        Get
            Return "Degradation (dB)"
        End Get
    End Property

    Protected Overrides ReadOnly Property HigherIsWorse As Boolean
        Get
            Return True
        End Get
    End Property
End Class
