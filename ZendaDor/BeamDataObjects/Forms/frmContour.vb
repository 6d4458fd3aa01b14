''' <summary>Asks for the gain (dB) of a contour or bore sight.</summary>
Public Class frmContour
    Inherits frmValueDialog

    Private numGain As NumericUpDown

    Public ReadOnly Property Gain As Single
        Get
            Return CSng(numGain.Value)
        End Get
    End Property

    Public Overloads Sub Initialize(ByVal sngGain As Single, ByVal strTitle As String)
        Text = strTitle
        ' Gain reads this control, so Initialize must run before Gain is read; values are limited
        ' to -100 to 100 dB with two decimals.
        numGain = AddNumber("Gain (dB):", -100, 100, 2, sngGain)
    End Sub

    Public Overloads Sub Initialize(ByVal obj As ITUAPI.GIMS.Elements.Contour, ByVal strTitle As String)
        ' Only the contour's gain is used; the contour itself is not kept.
        Initialize(obj.gain, strTitle)
    End Sub
End Class
