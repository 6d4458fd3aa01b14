' Shows event-reported progress in the status bar and checks whether a list row matches the
' current template's admin and satellite organisation.
Imports ZendaDor.Coordination
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Web

Partial Public Class frmIFICProcessing
    Inherits ZendaDor.frmDock
    Implements ZendaDor.frmDockInterface

    Private Sub ProgressChanged(ByVal sender As Object, ByVal e As ProgressEventArgs)
        ' A percent of -1 signals indeterminate progress, so the bar animates as a marquee and
        ' keeps its old value.
        If e.intPercent = -1 Then
            statusProgress.Style = ProgressBarStyle.Marquee
        Else
            statusProgress.Style = ProgressBarStyle.Continuous
            statusProgress.Value = e.intPercent
        End If

        ' With an empty message, the bar and label keep their visibility and the label keeps its
        ' text.
        If e.strMessage <> "" Then
            statusProgress.Visible = True
            statusProgressLabel.Visible = True
            statusProgressLabel.Text = e.strMessage
        End If
    End Sub

    Private Function MatchingAdmin(ByVal objItem As ListViewItem) As Boolean
        Dim strAdmin As String = objItem.SubItems(2).Text
        Dim strSatelliteOrganisation As String = objItem.SubItems(3).Text

        If objInit.objData.Template.Admin.Name = strAdmin Then
            ' A template without a satellite organisation matches only a blank column 3; otherwise
            ' the names must be equal.
            If (objInit.objData.Template.SatelliteOrganisation Is Nothing AndAlso strSatelliteOrganisation = "") OrElse (objInit.objData.Template.SatelliteOrganisation IsNot Nothing AndAlso objInit.objData.Template.SatelliteOrganisation.Name = strSatelliteOrganisation) Then
                Return True
            End If
        End If
        Return False
    End Function

End Class
