''' <summary>Builds AG/GSO data from a flat gain along the GSO arc (Simple) at the beam's orbital position.</summary>
Public Class frmGenerateAGGSO
    Inherits frmValueDialog

    Private numGain As NumericUpDown
    Private sngOrbitalLocation As Single

    ''' <summary>The generated data, set when the dialog closes with OK.</summary>
    Public gsoData As ITUAPI.GIMS.GSO_Data

    Public Sub Initialize(ByVal orbitalLocation As Single)
        Text = "Generate AG/GSO Data"
        sngOrbitalLocation = orbitalLocation
        numGain = AddNumber("Gain toward the GSO (dB):", -100, 100, 2, 0)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If DialogResult = DialogResult.OK Then
            gsoData = New ITUAPI.GIMS.GSO_Data
            gsoData.GenerateFromSimple(sngOrbitalLocation, CSng(numGain.Value))
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
