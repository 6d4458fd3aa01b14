''' <summary>
''' Plots the gain patterns of the earth station antennas of filings sent from a database browser's
''' output tree, one curve per associated earth station.
''' </summary>
Public Class frmESAntennaPlotter
    Implements frmDockInterface

    ''' <summary>
    ''' AntennaItem and InitObject are Serializable, so the list SaveData returns can be serialized
    ''' as it stands.
    ''' </summary>
    <Serializable()> Public Class AntennaItem
        Public Name As String
        Public Antenna As Antenna_EarthStation.interfaceEarthStationAntenna

        Public Sub New(ByVal strName As String, ByVal objAntenna As Antenna_EarthStation.interfaceEarthStationAntenna)
            Name = strName
            Antenna = objAntenna
        End Sub
    End Class

    <Serializable()> Public Class InitObject
        Public Data As New List(Of AntennaItem)
    End Class

    ''' <summary>
    ''' Curves take colours by index modulo 8, so the ninth curve reuses black.
    ''' </summary>
    Private Shared ReadOnly Colours As Color() = {Color.Black, Color.Red, Color.Blue, Color.Green, Color.Orange, Color.Purple, Color.Brown, Color.Teal}
    Private objInit As InitObject

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        ' An object that is not an InitObject only shows the message and leaves IsLocked and
        ' IsInitialized unchanged.
        If TypeOf obj Is InitObject Then
            objInit = CType(obj, InitObject)
            If MODULE_ANTENNA.Available Then
                ShowMessage("")
                DisplayData()
                IsLocked = False
                IsInitialized = True
            Else
                ShowMessage("You do not have a valid licence to view this antenna data. Please check your licence details in the options.")
                IsLocked = True
            End If
        Else
            ShowMessage("The initialization object associated with this antenna plotter was not valid.")
        End If
    End Sub

    Private Sub ShowMessage(ByVal strMessage As String)
        lblCompatibility.Text = strMessage
        lblCompatibility.Visible = (strMessage <> "")
        plot.Visible = (strMessage = "")
    End Sub

    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        Return objInit
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        ' This re-initializes only when the lock state disagrees with the licence, that is when
        ' the form is locked while the licence is available or unlocked while it is not.
        If IsLocked = MODULE_ANTENNA.Available Then Initialize(SaveData)
    End Sub

    ''' <summary>Adds the earth station antennas of the filings of the data source that meet the criteria.</summary>
    Public Sub AddData(ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria, ByVal strName As String)
        ' AddData first tries to unlock through UpdateLicence. It then returns without adding
        ' anything if the form is still locked or was never initialized.
        If IsLocked OrElse Not IsInitialized Then UpdateLicence()
        If Not IsInitialized OrElse IsLocked Then Exit Sub

        Cursor = Cursors.WaitCursor
        Try
            For Each objDB As Database.AccessDatabase In objDataSource.Data
                ' Every database of the source is searched with the same criteria, and each notice
                ' is populated before it is wrapped in cNoticeData.
                For Each objFiling As FilingData.NoticeData In New FilingData(objCriteria, objDB, objDataSource.SCHEMAKEY).Notices
                    objFiling.PopulateFilingData()
                    Dim objNotice As New cNoticeData(objFiling)
                    For Each objBeam As cBeamData In objNotice.Beams
                        For Each objGroup As cGroupData In objBeam.Groups
                            For Each objES As cAssociatedEarthStationData In objGroup.AssociatedEarthStations
                                ' Only earth stations with a CoAntenna are added, named "notice /
                                ' beam / group / station". Items are appended, so repeated calls
                                ' accumulate, duplicates included.
                                If objES.CoAntenna IsNot Nothing Then objInit.Data.Add(New AntennaItem(objNotice.ToString & " / " & objBeam.ToString & " / " & objGroup.ToString & " / " & objES.ToString, objES.CoAntenna))
                            Next
                        Next
                    Next
                Next
            Next
            ' The plot is rebuilt once after all the data is read. If reading throws, Finally
            ' still restores the cursor and the exception propagates.
            DisplayData()
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub DisplayData()
        ' The plot is cleared and refilled from objInit.Data each time, so curve order and colours
        ' follow the list order.
        plot.Data.Clear()
        For i As Integer = 0 To objInit.Data.Count - 1
            plot.Data.Add(New ctrlAntennaPlotViewer.DiagramES(objInit.Data(i).Name, Colours(i Mod Colours.Length), objInit.Data(i).Antenna))
        Next
        plot.RefreshPlot()
    End Sub
End Class
