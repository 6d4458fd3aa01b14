''' <summary>
''' Exports the gain contour diagrams of a beam data subtree: each diagram is written in the GIMS
''' exchange format (GXT) beside the chosen database file, named after it and the diagram.
''' </summary>
Public Class frmExportToGIMS
    Inherits frmValueDialog

    ''' <summary>
    ''' Every diagram is added already checked (see AddDiagrams), and CheckOnClick lets a single
    ''' click uncheck it.
    ''' </summary>
    Private ReadOnly lstDiagrams As New CheckedListBox With {.Height = 200, .CheckOnClick = True}
    ''' <summary>
    ''' Only this path's folder and its name without extension are used, to name the exported files.
    ''' </summary>
    Private strFile As String

    Public Sub Initialize(ByVal node As TreeNode, ByVal strFilename As String)
        Text = "Export to GIMS"
        strFile = strFilename
        lstDiagrams.Width = 360
        AddRow("Diagrams:", lstDiagrams)
        AddDiagrams(node)
    End Sub

    ''' <summary>
    ''' A diagram whose antenna is Nothing is left out, but its child nodes are still searched.
    ''' </summary>
    Private Sub AddDiagrams(ByVal node As TreeNode)
        If TypeOf node.Tag Is BeamDataObjects.bContourData AndAlso DirectCast(node.Tag, BeamDataObjects.bContourData).Antenna() IsNot Nothing Then
            lstDiagrams.Items.Add(New KeyValuePair(Of String, BeamDataObjects.bContourData)(BeamDataObjects.GlobalRoutines.NodeToName(node), CType(node.Tag, BeamDataObjects.bContourData)), True)
        End If
        For Each child As TreeNode In node.Nodes
            AddDiagrams(child)
        Next
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' Files are written only when the dialog closes with OK, so cancelling writes nothing.
        If DialogResult = DialogResult.OK Then
            Dim i As Integer = 0
            For Each item As KeyValuePair(Of String, BeamDataObjects.bContourData) In lstDiagrams.CheckedItems
                Dim objCustom As Antenna_SpaceStation.Custom = ToCustom(item.Value.Antenna())
                If objCustom Is Nothing OrElse objCustom.Data Is Nothing Then Continue For
                ' The counter grows only for diagrams that are actually written, so file numbers
                ' and GXT ids stay consecutive even when some diagrams are skipped.
                i += 1
                ' For example, with "data\plan.mdb" the third diagram written becomes
                ' "data\plan_3.gxt", and WriteAllText replaces any existing file of that name.
                Dim strGXT As String = IO.Path.Combine(IO.Path.GetDirectoryName(strFile), IO.Path.GetFileNameWithoutExtension(strFile) & "_" & i & ".gxt")
                Dim pol As ITUAPI.GIMS.Polarisation = If(objCustom.blnCoPolar, ITUAPI.GIMS.Polarisation.Co, ITUAPI.GIMS.Polarisation.Cross)
                ' The diagram's tree name fills both name fields, and the direction is always
                ' Downlink.
                IO.File.WriteAllText(strGXT, Main.ITU_GIMS.ConstructGXT(i, "", item.Key, "", item.Key, ITUAPI.GIMS.Direction.Downlink, pol, objCustom.Data, Nothing))
            Next
        End If
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Only Custom, GIMS and Simple antennas can be converted; any other type, or Nothing, gives
    ''' Nothing, which the export loop skips.
    ''' </summary>
    Private Shared Function ToCustom(ByVal ant As Antenna_SpaceStation.interfaceSpaceStationAntenna) As Antenna_SpaceStation.Custom
        If TypeOf ant Is Antenna_SpaceStation.Custom Then Return CType(ant, Antenna_SpaceStation.Custom)
        If TypeOf ant Is Antenna_SpaceStation.GIMS Then Return CType(ant, Antenna_SpaceStation.GIMS).ToCustom()
        If TypeOf ant Is Antenna_SpaceStation.Simple Then Return CType(ant, Antenna_SpaceStation.Simple).ToCustom()
        Return Nothing
    End Function
End Class
