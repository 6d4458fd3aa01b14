''' <summary>The Appendix 8 analysis results (frmAnalysis_*), listed by ctrlAnalysisResults.</summary>
Public Class ctrlAppendix8Results
    Inherits ctrlAnalysisResults

    Protected Overrides ReadOnly Property ValueName As String
        Get
            Return "ΔT/T (%)"
        End Get
    End Property

    ''' <summary>
    ''' A larger ΔT/T counts as worse, so each network pair reports its highest value.
    ''' </summary>
    Protected Overrides ReadOnly Property HigherIsWorse As Boolean
        Get
            Return True
        End Get
    End Property
End Class
