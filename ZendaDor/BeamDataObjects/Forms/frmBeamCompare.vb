''' <summary>Chooses another gain contour diagram of the beam data tree to compare with.</summary>
Public Class frmBeamCompare
    Inherits frmValueDialog

    ''' <summary>
    ''' Each item pairs a diagram's tree path with its contour data, and the DisplayMember set in
    ''' Initialize makes the list show only the path.
    ''' </summary>
    Private ReadOnly lstDiagrams As New ListBox With {.Height = 200}

    ''' <summary>The chosen diagram's antenna data, Nothing when none is chosen.</summary>
    Public ReadOnly Property Antenna As Antenna_SpaceStation.interfaceSpaceStationAntenna
        Get
            ' SelectedItem is Nothing when the list is empty or nothing is selected, so the TypeOf
            ' test fails and Nothing is returned instead of a failed cast.
            If Not TypeOf lstDiagrams.SelectedItem Is KeyValuePair(Of String, BeamDataObjects.bContourData) Then Return Nothing
            Return CType(lstDiagrams.SelectedItem, KeyValuePair(Of String, BeamDataObjects.bContourData)).Value.Antenna()
        End Get
    End Property

    Public Sub Initialize(ByVal data As ctrlBeamDataViewer.SaveData)
        Text = "Compare with..."
        lstDiagrams.DisplayMember = "Key"
        lstDiagrams.Width = 360
        AddRow("Diagram:", lstDiagrams)
        If data IsNot Nothing AndAlso data.objTreeData IsNot Nothing Then AddDiagrams(data.objTreeData.Nodes, "")
        ' Selecting the first diagram means Antenna returns an antenna straight away whenever at
        ' least one diagram was found.
        If lstDiagrams.Items.Count > 0 Then lstDiagrams.SelectedIndex = 0
    End Sub

    Private Sub AddDiagrams(ByVal nodes As List(Of TreeNodeData), ByVal strPath As String)
        If nodes Is Nothing Then Exit Sub
        For Each n In nodes
            ' An empty path marks a top-level node, so for example node "B" under top-level "A" is
            ' named "A / B".
            Dim strName As String = If(strPath = "", n.Text, strPath & " / " & n.Text)
            If TypeOf n.Tag Is BeamDataObjects.bContourData Then
                lstDiagrams.Items.Add(New KeyValuePair(Of String, BeamDataObjects.bContourData)(strName, CType(n.Tag, BeamDataObjects.bContourData)))
            End If
            AddDiagrams(n.Nodes, strName)
        Next
    End Sub
End Class
