' Holds the coordination model as a tree of nested classes: beam, group, and the group's
' emissions, findings and associated earth and space stations. Each class is built either from the
' matching FilingData object or from another instance of itself, and the copy constructors clone
' every child so a copy shares no child objects with its source. The Add methods set each child's
' Parent as it is added, and ToStringWithChildren uses those links to build a path such as "notice
' / beam / group". ToNode and UpdateNode turn each object into a TreeNode whose Tag points back to
' the object, with an image key for its kind. Beam antenna diagrams come from the GIMS database
' only when ITU_GIMS is set and the notice has both an orbital position and a notice ID.
Imports System.Math
Imports ITU_ProcessingAPI
Imports ITUAPI
Imports ITUAPI.GIMS

Namespace Coordination

    Partial Public Class Data

#Region "Classes"

        Partial Public Class cBeamData
            Implements Data.interfaceData, ICloneable

            ''' <summary>
            ''' Defaults describe a downlink beam named "BEAM" with 30 gain. A beam built through
            ''' the orbital-position constructor keeps these values.
            ''' </summary>
            Public Direction As FilingData.BeamData.typEmissionDirection = FilingData.BeamData.typEmissionDirection.Downlink : Public Name As String = "BEAM" : Public Gain As Single? = 30
            Public IsSteerable As Boolean = False : Public Parent As cNoticeData = Nothing : Public Tag As Object : Public Diagrams As Diagrams_SpaceStation = Nothing

#Region "Constructor"

            ''' <summary>
            ''' With no orbital position, Diagrams stays Nothing and the beam has no space-station
            ''' diagrams.
            ''' </summary>
            Public Sub New(ByVal orbPos As Single?)
                If orbPos.HasValue Then Diagrams = New Diagrams_SpaceStation(orbPos.Value)
            End Sub

            Public Sub New(ByVal notice As FilingData.NoticeData, ByVal beam As FilingData.BeamData)
                ' Direction and Name must be set before RetrieveGIMSBeamData runs, because that
                ' method reads both for the GIMS lookup.
                Direction = beam.EmissionDirection() : Name = beam.Name() : Gain = beam.Gain() : IsSteerable = beam.IsSteerable()
                ' Diagrams
                If ITU_GIMS Is Nothing Then
                    Diagrams = Nothing
                Else
                    RetrieveGIMSBeamData(notice, beam)
                End If
                ' Groups
                For Each group In beam.Groups
                    AddGroup(New cGroupData(group))
                Next
            End Sub

            ''' <summary>
            ''' Earth-station antennas never get diagrams here, and IsSteerable keeps its default of
            ''' False.
            ''' </summary>
            Public Sub New(ByVal notice As FilingData.NoticeData, ByVal esAntennaData As FilingData.EarthStationAntennaData)
                Direction = esAntennaData.EmissionDirection() : Name = esAntennaData.Name() : Gain = esAntennaData.Gain()
                ' Diagrams
                Diagrams = Nothing
                ' Groups
                For Each group In esAntennaData.Groups
                    AddGroup(New cGroupData(group))
                Next
            End Sub

            Public Sub New(ByVal obj As cBeamData)
                ' Parent is not copied, so the copy has no notice until a caller sets one.
                ' ToStringWithChildren needs that Parent. Tag is assigned rather than cloned, so
                ' the copy and its source share the same Tag object.
                With obj
                    Direction = .Direction : Name = .Name : Gain = .Gain : IsSteerable = .IsSteerable
                    If .Diagrams IsNot Nothing Then Diagrams = .Diagrams.Clone()
                    Tag = .Tag
                    For Each group In .Groups
                        ' Each group is cloned and then re-parented to this copy by AddGroup, so
                        ' the source beam's groups stay untouched.
                        AddGroup(group.Clone())
                    Next
                End With
            End Sub

#End Region

            ''' <summary>
            ''' The key is built from the direction's integer value and the name, joined by "|". For
            ''' example, a direction whose integer value is 1 and the name "S1" give "1|S1". Two
            ''' beams with the same name but opposite directions therefore get different keys.
            ''' </summary>
            Public Function Key() As String
                Dim Text As New List(Of String)
                Text.Add(CInt(Direction).ToString) : Text.Add(Name)
                Return Join(Text.ToArray, "|")
            End Function

            Public Function Clone() As cBeamData
                Return New cBeamData(Me)
            End Function

            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Clone()
            End Function

            Public Function ToNode() As TreeNode
                Dim retNode As New TreeNode(ToString()) With {.Tag = Me}
                ' Only Uplink and Downlink set an image; any other direction leaves the node's
                ' default image.
                Select Case Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : retNode.ImageKey = "BEAMUP" : retNode.SelectedImageKey = "BEAMUP"
                    Case FilingData.BeamData.typEmissionDirection.Downlink : retNode.ImageKey = "BEAMDOWN" : retNode.SelectedImageKey = "BEAMDOWN"
                End Select
                Return retNode
            End Function

            Public Sub UpdateNode(ByVal node As TreeNode)
                node.Text = ToString() : node.Tag = Me
                ' For directions other than Uplink and Downlink, the node keeps whatever image
                ' keys it already had.
                Select Case Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink : node.ImageKey = "BEAMUP" : node.SelectedImageKey = "BEAMUP"
                    Case FilingData.BeamData.typEmissionDirection.Downlink : node.ImageKey = "BEAMDOWN" : node.SelectedImageKey = "BEAMDOWN"
                End Select
            End Sub

            Public Sub AddGroup(ByVal obj As cGroupData)
                ' Setting Parent before adding keeps every group in Groups linked back to this
                ' beam, which ToStringWithChildren and the tree rely on.
                obj.Parent = Me : Groups.Add(obj)
            End Sub

            Public Sub RetrieveGIMSBeamData(ByVal notice As FilingData.NoticeData, ByVal beam As FilingData.BeamData)
                ' Both the orbital position and the notice ID are needed for the database lookup.
                ' If either is missing, Diagrams is cleared instead.
                Select Case notice.OrbitalPosition.HasValue AndAlso notice.NoticeID.HasValue
                    Case True
                        Dim DB2 As New GIMSDB
                        ' Get GIMS Antenna Data
                        Dim gimsDirection As ITUAPI.GIMS.Direction
                        ' A direction other than Uplink or Downlink leaves gimsDirection at the
                        ' enum's default value.
                        Select Case Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink : gimsDirection = ITUAPI.GIMS.Direction.Uplink
                            Case FilingData.BeamData.typEmissionDirection.Downlink : gimsDirection = ITUAPI.GIMS.Direction.Downlink
                        End Select
                        ' get notificationreason
                        Dim notificationReason As String = ""
                        ' The notification reason becomes its single-letter code. Any reason not
                        ' listed here leaves the code as an empty string.
                        Select Case notice.NotificationReason()
                            Case FilingData.NoticeData.typNotificationReason.A : notificationReason = "A"
                            Case FilingData.NoticeData.typNotificationReason.B : notificationReason = "B"
                            Case FilingData.NoticeData.typNotificationReason.C : notificationReason = "C"
                            Case FilingData.NoticeData.typNotificationReason.N : notificationReason = "N"
                            Case FilingData.NoticeData.typNotificationReason.P : notificationReason = "P"
                            Case FilingData.NoticeData.typNotificationReason.U : notificationReason = "U"
                        End Select
                        ' The lookup uses the beam's own Name, so the name must match the beam
                        ' name stored in the database.
                        Diagrams = New Diagrams_SpaceStation(DB2, notice.NoticeID.Value, notice.Admin(), notice.SatelliteNetworkName(), notificationReason, Me.Name, gimsDirection, notice.OrbitalPosition.Value)
                        ' Modify diagram
                        If beam.IsEllipseCO() Then Diagrams.antennaCO = beam.ToEllipseCO(notice.OrbitalPosition.Value)
                        If beam.IsEllipseX() Then Diagrams.antennaX = beam.ToEllipseX(notice.OrbitalPosition.Value)
                    Case Else : Diagrams = Nothing
                End Select
            End Sub

            Public Overrides Function ToString() As String
                Return Me.Name
            End Function

            Public Function ToStringWithChildren() As String Implements Data.interfaceData.ToStringWithChildren
                ' Parent must be set, because the path starts from the notice's ToString.
                Return Parent.ToString & " / " & ToString()
            End Function

            Public ReadOnly Property ToFrequencies() As Frequencies
                Get
                    ' The union is computed once on first read and cached. Groups or frequencies
                    ' changed afterwards are not reflected until the cache is cleared.
                    If _ToFrequencies Is Nothing Then
                        _ToFrequencies = New Frequencies
                        For Each grp In Groups
                            ' Starting from an empty Frequencies, each group's Freq is merged in,
                            ' so a beam with no groups yields an empty set.
                            _ToFrequencies = _ToFrequencies.Union(grp.Freq)
                        Next
                        Return _ToFrequencies
                    Else : Return _ToFrequencies
                    End If
                End Get
            End Property

        End Class

        <Serializable()>
        Public Class cGroupData
            Implements Data.interfaceData, ICloneable

            ''' <summary>
            ''' Default values, such as GroupID 1, noise 800 and the single service class MSS, apply
            ''' only to groups made with the parameterless constructor.
            ''' </summary>
            Public GroupID As Integer? = 1 : Public RegulatoryDateReceipt As Date? = Nothing : Public DateofReceiptofAPI As Date? = Nothing
            Public FindingsConfirmityWithRR As FilingData.GroupData.typFindingsConformityWithRR = FilingData.GroupData.typFindingsConformityWithRR.None
            Public FindingsRemark As FilingData.GroupData.typFindingsRemark = FilingData.GroupData.typFindingsRemark.None
            Public Polarization As FilingData.GroupData.typPolarisation = FilingData.GroupData.typPolarisation.Mixed : Public PolarizationAngle As Single? = Nothing
            Public Noise As Integer? = 800 : Public MaxPeakPower As Single? = Nothing : Public ContiguousBandwidth As Integer? = Nothing
            Public SANumber As Integer? = Nothing : Public ServiceClasses As List(Of FilingData.ServiceClassData.typClass) = {FilingData.ServiceClassData.typClass.MSS}.ToList
            Public Parent As cBeamData : Public Tag As Object : Public Freq As New Frequencies
            Public Emissions As New List(Of cEmissionData) : Public AssociatedEarthStations As New List(Of cAssociatedEarthStationData)
            Public AssociatedSpaceStations As New List(Of cAssociatedSpaceStationData) : Public Findings As New List(Of cFindingData)

#Region "Constructor"

            Public Sub New()
            End Sub

            Public Sub New(ByVal group As FilingData.GroupData)
                GroupID = group.GroupID() : RegulatoryDateReceipt = group.RegulatoryDateOfReceipt() : DateofReceiptofAPI = group.DateofReceiptofAPI()
                FindingsConfirmityWithRR = group.FindingsConformityWithRR() : FindingsRemark = group.FindingsRemark : Polarization = group.PolarizationType()
                PolarizationAngle = group.PolarizationAngle() : Noise = group.NoiseTemperature() : MaxPeakPower = group.MaxPeakPower()
                ContiguousBandwidth = group.ContiguousBandwidth() : SANumber = group.ServiceAreaNumber()
                ' ServiceClasses is replaced by a new list built from the filing, which drops the
                ' default MSS entry.
                ServiceClasses = group.ServiceClassTypeList().ToList : Freq = group.ToFrequencies(False) ' No limit here
                For Each ass_es In group.AssociatedEarthStations
                    AddAssociatedEarthStation(New cAssociatedEarthStationData(ass_es))
                Next
                For Each ass_ss In group.AssociatedSpaceStations
                    AddAssociatedSpaceStation(New cAssociatedSpaceStationData(ass_ss))
                Next
                For Each emiss In group.Emissions
                    AddEmission(New cEmissionData(emiss))
                Next
                For Each findingData In group.Findings
                    AddFinding(New cFindingData(findingData))
                Next
            End Sub

            ''' <summary>
            ''' Freq is cloned, and each child list is rebuilt from clones. The copy can therefore
            ''' be changed without touching the source. Parent is not copied, and Tag is shared.
            ''' </summary>
            Public Sub New(ByVal obj As cGroupData)
                With obj
                    GroupID = .GroupID : RegulatoryDateReceipt = .RegulatoryDateReceipt : DateofReceiptofAPI = .DateofReceiptofAPI
                    FindingsConfirmityWithRR = .FindingsConfirmityWithRR : FindingsRemark = .FindingsRemark : Polarization = .Polarization : PolarizationAngle = .PolarizationAngle
                    Noise = .Noise : SANumber = .SANumber : MaxPeakPower = .MaxPeakPower : ContiguousBandwidth = .ContiguousBandwidth : Tag = .Tag : Freq = .Freq.Clone

                    ' The list is cleared first because its field initializer already holds MSS.
                    ' Without clearing, the copy would carry an extra MSS entry.
                    ServiceClasses.Clear() : For Each Item In .ServiceClasses : ServiceClasses.Add(Item) : Next
                    For Each emiss In .Emissions
                        AddEmission(emiss.Clone())
                    Next
                    For Each obj_ass_es In .AssociatedEarthStations
                        AddAssociatedEarthStation(obj_ass_es.Clone())
                    Next
                    For Each obj_assoc_ss In .AssociatedSpaceStations
                        AddAssociatedSpaceStation(obj_assoc_ss.Clone())
                    Next
                    For Each findingData In .Findings
                        AddFinding(findingData.Clone())
                    Next
                End With
            End Sub

#End Region

            Public Function Clone() As cGroupData
                Return New cGroupData(Me)
            End Function

            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Clone()
            End Function

            Public Function ToNode() As TreeNode
                Return New TreeNode(ToString()) With {.Tag = Me, .ImageKey = "GROUP", .SelectedImageKey = "GROUP"}
            End Function

            Public Sub UpdateNode(ByVal node As TreeNode)
                ' Image keys are left as set by ToNode, because a group's image does not depend on
                ' its data.
                node.Text = ToString() : node.Tag = Me
            End Sub

            Public Sub AddEmission(ByVal obj As cEmissionData)
                obj.Parent = Me : Emissions.Add(obj)
            End Sub

            Public Sub AddAssociatedEarthStation(ByVal obj As cAssociatedEarthStationData)
                obj.Parent = Me : AssociatedEarthStations.Add(obj)
            End Sub

            Public Sub AddAssociatedSpaceStation(ByVal obj As cAssociatedSpaceStationData)
                obj.Parent = Me : AssociatedSpaceStations.Add(obj)
            End Sub

            Public Sub AddFinding(ByVal obj As cFindingData)
                obj.Parent = Me : Findings.Add(obj)
            End Sub

            ''' <summary>
            ''' Returns the first finding whose FindingType matches exactly, or Nothing when there
            ''' is no match or no list.
            ''' </summary>
            Public Function FindFinding(ByVal strFindingType As String) As cFindingData
                If Findings IsNot Nothing Then
                    For Each item In Findings
                        If item.FindingType = strFindingType Then Return item
                    Next
                    Return Nothing
                Else : Return Nothing
                End If
            End Function

            Public Overrides Function ToString() As String
                Return Me.GroupID.ToString()
            End Function

            Public Function ToStringWithChildren() As String Implements Data.interfaceData.ToStringWithChildren
                ' For example, group 3 under beam "S1" of a notice shown as "N" yields "N / S1 /
                ' 3". This works only when the beam's Parent is set.
                Return Parent.ToStringWithChildren & " / " & ToString()
            End Function

            Public Function IsSecondaryService() As Boolean
                ' HasFlag is true whenever the remarkS bit is set, even when other remark flags
                ' are set as well.
                Return FindingsRemark.HasFlag(FilingData.GroupData.typFindingsRemark.remarkS)
            End Function

        End Class

        <Serializable()>
        Public Class cFindingData
            Implements Data.interfaceData, ICloneable

            Public FindingType As String = "" : Public FindingDate As Date? = Nothing
            Public Provision As String = "" : Public Parent As cGroupData = Nothing : Public Tag As Object

            Public Sub New()
            End Sub

            Public Sub New(ByVal finding As FilingData.FindingsData)
                FindingType = finding.FindingType() : FindingDate = finding.FindingDate() : Provision = finding.Provision()
            End Sub

            ''' <summary>
            ''' Only the three finding values are copied. Tag is not copied, and Parent is left for
            ''' AddFinding to set.
            ''' </summary>
            Public Sub New(ByVal obj As cFindingData)
                With obj
                    FindingType = .FindingType : FindingDate = .FindingDate : Provision = .Provision
                End With
            End Sub

            Public Function Clone() As cFindingData
                Return New cFindingData(Me)
            End Function

            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Clone()
            End Function

            Public Function ToNode() As TreeNode
                Return New TreeNode(ToString()) With {.Tag = Me, .ImageKey = "FINDING", .SelectedImageKey = "FINDING"}
            End Function

            Public Sub UpdateNode(ByVal node As TreeNode)
                node.Text = ToString() : node.Tag = Me
            End Sub

            Public Overrides Function ToString() As String
                ' Empty or missing parts are shown as "(none)". For example, type "X" with no date
                ' and an empty provision gives "X, (none), (none)".
                Dim strFindingType As String = FindingType : If strFindingType = "" Then strFindingType = "(none)"
                Dim strFindingDate As String = "(none)" : If FindingDate.HasValue Then strFindingDate = FindingDate.Value.ToShortDateString
                Dim strProvision As String = Me.Provision : If strProvision = "" Then strProvision = "(none)"
                Return strFindingType & ", " & strFindingDate & ", " & strProvision
            End Function

            Public Function ToStringWithChildren() As String Implements Data.interfaceData.ToStringWithChildren
                Return Parent.ToStringWithChildren & " / " & ToString()
            End Function

            ''' <summary>
            ''' When this finding has a date, obj must also have one to match. Dates are compared
            ''' as short date strings, so the time of day is ignored.
            ''' </summary>
            Public Function IsEqualTo(ByVal obj As cFindingData) As Boolean
                If FindingDate.HasValue Then
                    ' Parent and Tag play no part in the comparison, and obj must not be Nothing.
                    Return (FindingType = obj.FindingType AndAlso Provision = obj.Provision AndAlso obj.FindingDate.HasValue AndAlso FindingDate.Value.ToShortDateString = obj.FindingDate.Value.ToShortDateString)
                Else
                    ' An undated finding matches only another undated finding with the same type
                    ' and provision.
                    Return (FindingType = obj.FindingType AndAlso Provision = obj.Provision AndAlso Not obj.FindingDate.HasValue)
                End If
            End Function

        End Class

        <Serializable()>
        Public Class cEmissionData
            Implements Data.interfaceData, ICloneable

            ''' <summary>
            ''' The defaults form a complete sample carrier, so an emission made with the
            ''' parameterless constructor can be used before any real data is loaded.
            ''' </summary>
            Public Name As String = "1M00G7W" : Public MaxPower As Single? = 10 : Public MinPower As Single? = 0
            Public MaxPSD As Single? = -50 : Public PSDoverBW As Single? = -50 : Public PSDoverNBW As Single? = -50
            Public MinPSD As Single? = -60 : Public CN As Single? = 12 : Public NecessaryBandwidth As Single? = 1000
            Public EmissionType As FilingData.EmissionData.typCarrier = FilingData.EmissionData.typCarrier.Digital
            Public Parent As cGroupData = Nothing : Public Tag As Object

            Public Sub New()
            End Sub

            Public Sub New(ByVal emiss As FilingData.EmissionData)
                Name = emiss.EmissionCode() : MaxPower = emiss.MaxPower : MinPower = emiss.MinPower : MaxPSD = emiss.MaxPSD
                PSDoverBW = emiss.PSDoverBW : PSDoverNBW = emiss.PSDoverNBW : MinPSD = emiss.MinPSD : CN = emiss.CN
                NecessaryBandwidth = emiss.NecessaryBandwidth : EmissionType = emiss.EmissionType
            End Sub

            Public Sub New(ByVal obj As cEmissionData)
                With obj
                    ' All values, including Tag, are copied. Parent is left for AddEmission to set
                    ' on the group that receives the clone.
                    Name = .Name : MaxPower = .MaxPower : MinPower = .MinPower : MaxPSD = .MaxPSD : PSDoverBW = .PSDoverBW
                    PSDoverNBW = .PSDoverNBW : MinPSD = .MinPSD : CN = .CN : NecessaryBandwidth = .NecessaryBandwidth
                    EmissionType = .EmissionType : Tag = .Tag
                End With
            End Sub

            Public Function Clone() As cEmissionData
                Return New cEmissionData(Me)
            End Function

            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Clone()
            End Function

            Public Function ToNode() As TreeNode
                Return New TreeNode(ToString()) With {.Tag = Me, .ImageKey = "EMISSION", .SelectedImageKey = "EMISSION"}
            End Function

            Public Sub UpdateNode(ByVal node As TreeNode)
                node.Text = ToString() : node.Tag = Me
            End Sub

            Public Overrides Function ToString() As String
                Return Name.ToString
            End Function

            Public Function ToStringWithChildren() As String Implements Data.interfaceData.ToStringWithChildren
                ' The group's Parent must be set for this path to build, so the emission must be
                ' attached to a group that is attached to a beam.
                Return Parent.ToStringWithChildren & " / " & ToString()
            End Function

        End Class

        <Serializable()>
        Partial Public Class cAssociatedEarthStationData
            Implements Data.interfaceData, ICloneable

            Public Name As String = "Earth Station" : Public Noise As Integer? = 200
            Public Type As FilingData.AssociatedEarthStationData.typAssociatedEarthStation = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical
            ''' <summary>
            ''' By default the antenna is a built-in pattern. The filing constructor always replaces
            ''' it with an APL antenna built from the filing's values.
            ''' </summary>
            Public Location As PointF? = Nothing : Public CoAntenna As Antenna_EarthStation.interfaceEarthStationAntenna = New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.REC_S580_6, 51.9, 0.43, 0.7, Nothing)
            Public RefSitSE As Single? : Public Parent As cGroupData : Public Tag As Object

            Public Sub New()
            End Sub

            Public Sub New(ByVal es As FilingData.AssociatedEarthStationData)
                ' Typical, worst-case and centre-of-coverage stations keep their filed name. A
                ' test point is named from its sequence number, so sequence 4 gives "Test Point
                ' 4". Any other type keeps the default "Earth Station".
                Select Case es.Type
                    Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.WorstCase, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.CentreOfCoverage : Name = es.Name()
                    Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint : Name = "Test Point " & es.SequenceNumber.ToString
                End Select
                Noise = es.NoiseTemperature : Type = es.Type : Location = es.Location
                CoAntenna = New Antenna_EarthStation.APL(True, es.CoPolarRadiationPatternCode(), es.Gain(), es.Beamwidth(), 0.7, es.Diameter())
                ' Only the first AP30B reference entry is used. Without any entries, RefSitSE
                ' stays Nothing.
                If es.AP30B_Ref_Se IsNot Nothing AndAlso es.AP30B_Ref_Se.Count > 0 Then RefSitSE = es.AP30B_Ref_Se(0).ReferenceSECI()
            End Sub

            Public Sub New(ByVal obj As cAssociatedEarthStationData)
                With obj
                    Name = .Name : Noise = .Noise : Type = .Type : Location = .Location
                    ' When the source has no antenna, the copy keeps its default built-in antenna
                    ' rather than Nothing.
                    If .CoAntenna IsNot Nothing Then CoAntenna = .CoAntenna.Clone()
                    RefSitSE = .RefSitSE : Tag = .Tag
                End With
            End Sub

            Public Function Clone() As cAssociatedEarthStationData
                Return New cAssociatedEarthStationData(Me)
            End Function

            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Clone()
            End Function

            Public Function ToNode() As TreeNode
                ' No UpdateNode is defined here, so the node text is set only when the node is
                ' created.
                Return New TreeNode(ToString()) With {.Tag = Me, .ImageKey = "ES_ANTENNA", .SelectedImageKey = "ES_ANTENNA"}
            End Function

        End Class

#End Region

    End Class
End Namespace
