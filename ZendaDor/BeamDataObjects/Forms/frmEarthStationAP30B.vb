''' <summary>Asks for an Appendix 30B test point's name, location (degrees) and optional reference C/I (dB).</summary>
Public Class frmEarthStationAP30B
    Inherits frmEarthStation

    Private chkRefSitSE As CheckBox
    Private numRefSitSE As NumericUpDown

    ''' <summary>Nothing when no reference value is given.</summary>
    Public ReadOnly Property RefSitSE As Single?
        Get
            If chkRefSitSE.Checked Then Return CSng(numRefSitSE.Value)
            Return Nothing
        End Get
    End Property

    Public Overloads Sub Initialize(ByVal strName As String, ByVal location As PointF, ByVal strTitle As String, ByVal sngRefSitSE As Single?)
        Initialize(strName, location, strTitle)
        chkRefSitSE = AddRow("", New CheckBox With {.Text = "Reference C/I given", .Checked = sngRefSitSE.HasValue})
        numRefSitSE = AddNumber("Reference C/I (dB):", -100, 100, 2, If(sngRefSitSE, 0))
    End Sub
End Class
