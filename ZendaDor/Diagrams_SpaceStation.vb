''' <summary>
''' Holds the antenna, service-area and AG/GSO diagrams of one space station beam, each kept as a
''' co-polar (CO) and cross-polar (X) pair, along with the orbital position they belong to. A
''' station is built either as a simple co-polar placeholder at a given position or from the GIMS
''' database. The database constructors open the connection, optionally resolve the administration,
''' network name and notification reason from the notice ID, and then let PopulateWithDiagramData
''' fill whichever polarisations the beam has. Clone, Equals and MoveOrbitalPosition each walk the
''' same six diagram members plus the position, so a new member must be added to all three. FindSA
''' and the Test functions let reports query the loaded diagrams.
''' </summary>
<Serializable()> _
Public Class Diagrams_SpaceStation
    ''' <summary>
    ''' Co-polar and cross-polar antennas; either stays Nothing when the beam has no gain contour
    ''' for that polarisation.
    ''' </summary>
    Public antennaCO As Antenna_SpaceStation.interfaceSpaceStationAntenna = Nothing
    Public antennaX As Antenna_SpaceStation.interfaceSpaceStationAntenna = Nothing
    ''' <summary>
    ''' The service-area lists start empty and are replaced, not appended to, when diagrams are
    ''' loaded, so their order follows the GIMS result.
    ''' </summary>
    Public saCO As New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
    Public saX As New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
    Public aggsoCO As AGGSO_SpaceStation.interfaceSpaceStationAGGSO = Nothing
    Public aggsoX As AGGSO_SpaceStation.interfaceSpaceStationAGGSO = Nothing
    ''' <summary>
    ''' Position shared by every diagram member; MoveOrbitalPosition keeps the members in step with
    ''' it.
    ''' </summary>
    Public orbitalLocation As Single = 0.0F

#Region "Constructors"

    ''' <summary>
    ''' Leaves every diagram member unset and the lists empty; Clone relies on this to fill a fresh
    ''' copy.
    ''' </summary>
    Public Sub New()
        'Do nothing
    End Sub

    ''' <summary>
    ''' Builds a minimal co-polar station with one simple antenna and a single service area numbered
    ''' "1", so FindSA(1) returns it.
    ''' </summary>
    Public Sub New(ByVal orbPos As Single)

        orbitalLocation = orbPos

        antennaCO = New Antenna_SpaceStation.Simple(orbPos, Nothing, True)

        saCO = New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
        saCO.Add(New ServiceArea_SpaceStation.Simple(orbPos, "SA", "1", True))

        'Do not create a cross-polar back up as no amount of SA's will ever displayed
        'in the Coverage Identification Report and will be ignored totally at the 
        'Coverage Availability Stage.

    End Sub

    ''' <summary>
    ''' Resolves the administration, network name and notification reason from the notice ID before
    ''' loading; if that lookup fails, its Diagrams_SpaceStationException propagates and no diagrams
    ''' are loaded.
    ''' </summary>
    Public Sub New(ByVal gimsDB As ITUAPI.GIMS.GIMSDB, ByVal NoticeID As Integer, ByVal BeamName As String, ByVal Direction As ITUAPI.GIMS.Direction, ByVal orbPos As Single)
        Try

            orbitalLocation = orbPos

            gimsDB.Open(Main.ITU_GIMS)

            'find the Admin, Network and Notification from the NoticeID.
            'Note, if ITU do not obtain this info they should put it in the Diagram Table
            Dim strAdmin As String = ""
            Dim strNetworkName As String = ""
            Dim strNotificationReason As String = ""
            ' Fills the three strings by reference and throws unless a matching administration row
            ' is found.
            Me.LookupAdmNetworkNameNtfRsnFromGIMS(NoticeID, strAdmin, strNetworkName, strNotificationReason)

            PopulateWithDiagramData(gimsDB, NoticeID, strAdmin, strNetworkName, strNotificationReason, BeamName, Direction)

        Catch ex As Exception
            ' Rethrows unchanged so the caller sees the original exception, while Finally still
            ' closes the connection.
            Throw

        Finally
            'Close the connection to the database
            Main.ITU_GIMS.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Same as the lookup constructor, but the caller supplies the administration, network name and
    ''' notification reason, so no network-name query is made.
    ''' </summary>
    Public Sub New(ByVal gimsDB As ITUAPI.GIMS.GIMSDB, ByVal NoticeID As Integer, ByVal Admin As String, ByVal NetworkName As String, ByVal NotificationReason As String, ByVal BeamName As String, ByVal Direction As ITUAPI.GIMS.Direction, ByVal orbPos As Single)
        Try

            orbitalLocation = orbPos

            gimsDB.Open(Main.ITU_GIMS)

            PopulateWithDiagramData(gimsDB, NoticeID, Admin, NetworkName, NotificationReason, BeamName, Direction)

        Catch ex As Exception
            Throw

        Finally
            'Close the connection to the database
            Main.ITU_GIMS.Close()
        End Try

    End Sub

#End Region

#Region "Clone"


    ''' <summary>
    ''' Create a deep copy of all the diagrams of this space station
    ''' </summary>
    Public Function Clone() As Diagrams_SpaceStation
        'Create a new object
        Dim objNew As New Diagrams_SpaceStation

        objNew.orbitalLocation = Me.orbitalLocation


        If antennaCO IsNot Nothing Then
            ' Each member clones itself, so the copy shares no diagram objects with this station.
            objNew.antennaCO = antennaCO.Clone()
        End If

        If antennaX IsNot Nothing Then
            objNew.antennaX = antennaX.Clone()
        End If

        ' Adds into the empty lists created by the new object's field initialisers.
        If saCO IsNot Nothing AndAlso saCO.Count > 0 Then
            For Each sa In saCO
                objNew.saCO.Add(sa.Clone)
            Next
        End If

        If saX IsNot Nothing AndAlso saX.Count > 0 Then
            For Each sa In saX
                objNew.saX.Add(sa.Clone)
            Next
        End If

        If aggsoCO IsNot Nothing Then
            objNew.aggsoCO = aggsoCO.Clone
        End If

        If aggsoX IsNot Nothing Then
            objNew.aggsoX = aggsoX.Clone
        End If

        Return objNew
    End Function

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns the first service area in the chosen polarisation list whose SANumber parses to the
    ''' requested integer, and Nothing if none does. SANumbers that are not integers are skipped, so
    ''' "01" matches 1 while "1a" never matches.
    ''' </summary>
    Public Function FindSA(ByVal SANumber As Integer, Optional ByVal blnCoPolar As Boolean = True) As ServiceArea_SpaceStation.interfaceSpaceStationSA

        Dim CurrentList As List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)

        'This function is usually called from a report when the report has found a number
        'in the database in which case we will look for the SA zone

        If blnCoPolar Then
            CurrentList = Me.saCO
        Else
            CurrentList = Me.saX
        End If

        If CurrentList IsNot Nothing AndAlso CurrentList.Count > 0 Then

            For Each sa In CurrentList
                Dim number As Integer
                If Integer.TryParse(sa.SANumber, number) Then
                    If number = SANumber Then
                        Return sa
                    End If
                End If
            Next

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Does nothing if the position is unchanged. Otherwise each member is replaced by the object
    ''' its own MoveOrbitalPosition returns, so the code works whether a member moves itself or
    ''' hands back a new one.
    ''' </summary>
    Public Sub MoveOrbitalPosition(ByVal newSatPos As Single)

        'Move the orbital location
        If Not newSatPos = Me.orbitalLocation Then
            Me.orbitalLocation = newSatPos

            If antennaCO IsNot Nothing Then
                antennaCO = antennaCO.MoveOrbitalPosition(newSatPos)
            End If

            If antennaX IsNot Nothing Then
                antennaX = antennaX.MoveOrbitalPosition(newSatPos)
            End If

            If saCO IsNot Nothing AndAlso saCO.Count > 0 Then
                ' Collects the moved service areas into a new list, since changing saCO while it
                ' is being enumerated would throw.
                Dim newList As New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
                For Each sa In saCO
                    newList.Add(sa.MoveOrbitalPosition(newSatPos))
                Next
                saCO = newList
            End If

            If saX IsNot Nothing AndAlso saX.Count > 0 Then
                Dim newList As New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
                For Each sa In saX
                    newList.Add(sa.MoveOrbitalPosition(newSatPos))
                Next
                saX = newList
            End If

            If aggsoCO IsNot Nothing Then
                aggsoCO = aggsoCO.MoveOrbitalPosition(newSatPos)
            End If

            If aggsoX IsNot Nothing Then
                aggsoX = aggsoX.MoveOrbitalPosition(newSatPos)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Gives a fixed message when there is no co-polar antenna; otherwise the antenna's own Test
    ''' result is returned.
    ''' </summary>
    Public Function Test_AntennaCO() As String
        'Just return a string stating failure
        If antennaCO Is Nothing Then
            Return "No Co-Polar Antenna Data found"
        End If
        Return antennaCO.Test()
    End Function

    ''' <summary>
    ''' Same pattern as Test_AntennaCO, applied to the co-polar AG/GSO diagram.
    ''' </summary>
    Public Function Test_AGGSOCO() As String
        'Just return a string stating failure
        If aggsoCO Is Nothing Then
            Return "No AG/GSO Data found"
        End If
        Return aggsoCO.Test()
    End Function

#End Region

#Region "Overloads"
    ''' <summary>
    ''' Two stations are equal when their positions match exactly and each pair of members is either
    ''' both Nothing or equal by the member's own Equals. Service-area lists must match in length
    ''' and in order, so the same areas in a different order compare unequal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        If TypeOf obj Is Diagrams_SpaceStation Then
            With CType(obj, Diagrams_SpaceStation)

                ' Exact Single comparison with no tolerance.
                If Not Me.orbitalLocation = .orbitalLocation Then Return False


                If Me.antennaCO IsNot Nothing AndAlso .antennaCO IsNot Nothing Then
                    If Not Me.antennaCO.Equals(.antennaCO) Then
                        Return False
                    End If
                ElseIf Not (Me.antennaCO Is Nothing AndAlso .antennaCO Is Nothing) Then
                    Return False
                End If

                If Me.antennaX IsNot Nothing AndAlso .antennaX IsNot Nothing Then
                    If Not Me.antennaX.Equals(.antennaX) Then
                        Return False
                    End If
                ElseIf Not (Me.antennaX Is Nothing AndAlso .antennaX Is Nothing) Then
                    Return False
                End If

                If Me.saCO IsNot Nothing AndAlso .saCO IsNot Nothing Then
                    If Me.saCO.Count = .saCO.Count Then
                        For c = 0 To Me.saCO.Count - 1
                            If Not Me.saCO(c).Equals(.saCO(c)) Then
                                Return False
                            End If
                        Next
                    Else
                        Return False
                    End If
                ElseIf Not (Me.saCO Is Nothing AndAlso .saCO Is Nothing) Then
                    Return False
                End If

                If Me.saX IsNot Nothing AndAlso .saX IsNot Nothing Then
                    If Me.saX.Count = .saX.Count Then
                        For c = 0 To Me.saX.Count - 1
                            If Not Me.saX(c).Equals(.saX(c)) Then
                                Return False
                            End If
                        Next
                    Else
                        Return False
                    End If
                ElseIf Not (Me.saX Is Nothing AndAlso .saX Is Nothing) Then
                    Return False
                End If

                If Me.aggsoCO IsNot Nothing AndAlso .aggsoCO IsNot Nothing Then
                    If Not Me.aggsoCO.Equals(.aggsoCO) Then
                        Return False
                    End If
                ElseIf Not (Me.aggsoCO Is Nothing AndAlso .aggsoCO Is Nothing) Then
                    Return False
                End If

                If Me.aggsoX IsNot Nothing AndAlso .aggsoX IsNot Nothing Then
                    If Not Me.aggsoX.Equals(.aggsoX) Then
                        Return False
                    End If
                ElseIf Not (Me.aggsoX Is Nothing AndAlso .aggsoX Is Nothing) Then
                    Return False
                End If

                Return True
            End With
        Else
            ' Any other type falls back to Object.Equals, which compares references and so returns
            ' False here.
            Return MyBase.Equals(obj)
        End If

    End Function
#End Region

#Region "Populate Data"

    ''' <summary>
    ''' Asks GIMS which polarisations the beam has, then, for each of Co and Cross, fetches the
    ''' diagram flags. It builds an antenna when a gain contour exists, one service area per listed
    ''' area, and an AG/GSO diagram when the GSO flag is set. The final Boolean passed to each
    ''' diagram type marks it as co-polar (True) or cross-polar (False).
    ''' </summary>
    Private Sub PopulateWithDiagramData(ByVal gimsDB As ITUAPI.GIMS.GIMSDB, ByVal NoticeID As Integer, ByVal Admin As String, ByVal NetworkName As String, ByVal NotificationReason As String, ByVal BeamName As String, ByVal Direction As ITUAPI.GIMS.Direction)
        Dim Polarisations As List(Of ITUAPI.GIMS.Polarisation) = Nothing
        Try

            ' A GIMSException here is swallowed, leaving Polarisations as Nothing, so the station
            ' keeps no loaded diagrams instead of failing.
            Polarisations = Main.ITU_GIMS.RetrievePolarisation(NoticeID, BeamName, Direction)
        Catch ex1 As ITUAPI.GIMS.GIMSException

        End Try

        'this will return some details of reciever systems,
        'the number of antennas at this reciever and the highest antenna
        'gain at this reciever.
        If Polarisations IsNot Nothing AndAlso Polarisations.Count > 0 Then

            ' Maps the GIMS direction to the shaped-beam direction used by the diagram types;
            ' anything other than Uplink becomes Downlink.
            Dim direct As ITUAPI.SHAPEDBEAM.Direction = ITUAPI.SHAPEDBEAM.Direction.Downlink
            If Direction = ITUAPI.GIMS.Direction.Uplink Then direct = ITUAPI.SHAPEDBEAM.Direction.Uplink

            If Polarisations.Contains(ITUAPI.GIMS.Polarisation.Co) Then
                'Go get all the diagrams for the CO-polar beam
                Dim opbDiagramCO As ITUAPI.GIMS.Diagrams = Main.ITU_GIMS.RetrieveDiagrams(NoticeID, BeamName, Direction, ITUAPI.GIMS.Polarisation.Co)
                If opbDiagramCO.GainContour Then
                    antennaCO = New Antenna_SpaceStation.GIMS(gimsDB, NoticeID, NetworkName, Admin, BeamName, direct, NotificationReason, True)
                End If
                If opbDiagramCO.ServiceAreas IsNot Nothing AndAlso opbDiagramCO.ServiceAreas.Count > 0 Then
                    ' Replaces the list rather than adding to it, so existing entries such as the
                    ' initial empty list are discarded.
                    saCO = New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
                    For Each sa In opbDiagramCO.ServiceAreas
                        Dim sSa As New ServiceArea_SpaceStation.GIMS(gimsDB, NoticeID, NetworkName, Admin, BeamName, direct, NotificationReason, sa, True)
                        saCO.Add(sSa)
                    Next
                End If
                If opbDiagramCO.GSO Then
                    aggsoCO = New AGGSO_SpaceStation.GIMS(gimsDB, NoticeID, NetworkName, Admin, BeamName, direct, NotificationReason, True)
                End If
            End If

            If Polarisations.Contains(ITUAPI.GIMS.Polarisation.Cross) Then
                'Go get all the diagrams for the CROSS-polar beam
                Dim opbDiagramX As ITUAPI.GIMS.Diagrams = Main.ITU_GIMS.RetrieveDiagrams(NoticeID, BeamName, Direction, ITUAPI.GIMS.Polarisation.Cross)
                ' Same construction as the co-polar branch, with False marking each member as
                ' cross-polar.
                If opbDiagramX.GainContour Then
                    antennaX = New Antenna_SpaceStation.GIMS(gimsDB, NoticeID, NetworkName, Admin, BeamName, direct, NotificationReason, False)
                End If
                If opbDiagramX.ServiceAreas IsNot Nothing AndAlso opbDiagramX.ServiceAreas.Count > 0 Then
                    saX = New List(Of ServiceArea_SpaceStation.interfaceSpaceStationSA)
                    For Each sa In opbDiagramX.ServiceAreas
                        Dim sSa As New ServiceArea_SpaceStation.GIMS(gimsDB, NoticeID, NetworkName, Admin, BeamName, direct, NotificationReason, sa, False)
                        saX.Add(sSa)
                    Next
                End If
                If opbDiagramX.GSO Then
                    aggsoX = New AGGSO_SpaceStation.GIMS(gimsDB, NoticeID, NetworkName, Admin, BeamName, direct, NotificationReason, False)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets Admin and returns only when exactly one network name exists, that name splits into
    ''' three tokens, and a row from the network's list has the same notice ID and notification
    ''' reason. Every other path ends in the throw at the bottom.
    ''' </summary>
    Private Sub LookupAdmNetworkNameNtfRsnFromGIMS(ByVal NoticeID As Integer, ByRef Admin As String, ByRef NetworkName As String, ByRef NotificationReason As String)
        'Get Network names from Diagrams
        Dim ListNetworks As List(Of String) = Main.ITU_GIMS.RetrieveNetworkNames(NoticeID)
        If ListNetworks.Count = 1 Then 'Give up if more than one!
            'If one, then see if there is Network name, Notification Reason and Administration
            Dim ArrayDetails As List(Of String) = Split(Replace(ListNetworks.Item(0), ">", ""), "<").ToList
            If ArrayDetails.Count = 3 Then 'Give up if ArrayDetails.Count <> 3
                'reassign values
                NetworkName = ArrayDetails(1)
                NotificationReason = ArrayDetails(2)

                'Check for possible Admin values for this notice id and network name
                'Expected count is 1 but if more than one, we will compare the notice ID and Notification Reason with these values
                Dim ListNtfRsnAdm As List(Of String) = Main.ITU_GIMS.RetrieveNetworkIDNtfRsnAdm(NetworkName)
                For Each NtfRsnAdm In ListNtfRsnAdm
                    Dim ArrayNtfRsnAdm As List(Of String) = Split(Replace(NtfRsnAdm, ">", ""), "<").ToList
                    'the expected count should be 4, the token before the first "<" being ""
                    If ArrayNtfRsnAdm.Count = 4 Then
                        ' For "<123><RSN><ADM>" this gives notice 123 and reason RSN, and item 3,
                        ' ADM, becomes the administration.
                        Dim NoticeFromDatabase As String = ArrayNtfRsnAdm(1)
                        Dim NtfRsnFromDatabase As String = ArrayNtfRsnAdm(2)
                        ' The notice ID is compared as text, so a stored "0123" would not match
                        ' 123.
                        If NoticeFromDatabase = NoticeID.ToString AndAlso NtfRsnFromDatabase = NotificationReason Then
                            Admin = ArrayNtfRsnAdm(3)
                            Exit Sub
                        End If
                    End If
                Next
            End If
        End If
        ' Reached on zero or several network names, a wrong token count, or no matching row;
        ' NetworkName and NotificationReason may already have been overwritten by then.
        Throw New Diagrams_SpaceStationException("Unable to retrieve Admin, Network Name and Notification Reason data.")
    End Sub

#End Region

#Region "Exceptions"
    ''' <summary>
    ''' Raised when the notice's administration, network name or notification reason cannot be
    ''' resolved; the serialization constructor lets it be serialized like the outer class.
    ''' </summary>
    <Serializable()>
    Public Class Diagrams_SpaceStationException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
#End Region

End Class
