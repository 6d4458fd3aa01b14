''' <summary>
''' Edits the diagrams of one analysis input beam (antennas, service areas, AG/GSO) in the beam data
''' viewer. Opened by the property grid's diagram editor of gBeamData; RetrieveData gives the edited
''' diagrams.
''' </summary>
Public Class frmBeamData
    Inherits Form

    Private ReadOnly cBeamDataViewer As New ctrlBeamDataViewer With {.Dock = DockStyle.Fill}
    Private nodeBeam As TreeNode
    Private sngOrbitalPosition As Single = 0

    Public Sub New()
        Dim pnlBottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
        Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Size = New Size(125, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Size = New Size(125, 23), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Me.ClientSize = New Size(800, 600)
        btnOK.Location = New Point(Me.ClientSize.Width - 260, 9)
        btnCancel.Location = New Point(Me.ClientSize.Width - 130, 9)
        pnlBottom.Controls.AddRange(New Control() {btnOK, btnCancel})
        Me.Controls.Add(cBeamDataViewer)
        Me.Controls.Add(pnlBottom)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowIcon = False
        Me.Text = "Beam Data"
    End Sub

    ''' <summary>
    ''' The notice gives the orbital position the diagrams are placed at; without one they are
    ''' placed at 0.
    ''' </summary>
    Public Sub Initialize(ByVal beam As Coordination.Data.gBeamData, ByVal notice As Coordination.Data.cNoticeData)
        If notice IsNot Nothing AndAlso notice.OrbitalPosition.HasValue Then sngOrbitalPosition = notice.OrbitalPosition.Value
        Dim eDir As ITUAPI.GIMS.Direction = ITUAPI.GIMS.Direction.Downlink
        If beam.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then eDir = ITUAPI.GIMS.Direction.Uplink
        Me.Text = "Beam Data: " & beam.BeamName
        cBeamDataViewer.Initialize()
        nodeBeam = New BeamDataObjects.bBeamData(beam.BeamName, eDir, sngOrbitalPosition, True).ToNode(cBeamDataViewer)
        nodeBeam.Nodes.AddRange(BeamDataObjects.GlobalRoutines.DiagramsToNodes(cBeamDataViewer, beam.Diagrams).ToArray)
        cBeamDataViewer.AddNode(nodeBeam)
    End Sub

    Public Function RetrieveData() As Diagrams_SpaceStation
        Return BeamDataObjects.GlobalRoutines.NodesToDiagrams(nodeBeam, sngOrbitalPosition)
    End Function
End Class
