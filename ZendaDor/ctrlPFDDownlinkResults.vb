''' <summary>The downlink PFD analysis results (frmAnalysis_*), listed by ctrlAnalysisResults.</summary>
Public Class ctrlPFDDownlinkResults
    Inherits ctrlAnalysisResults

    Protected Overrides ReadOnly Property ValueName As String
        Get
            Return "PFD Excess (dB)"
        End Get
    End Property

    Protected Overrides ReadOnly Property HigherIsWorse As Boolean
        Get
            Return True
        End Get
    End Property
End Class
