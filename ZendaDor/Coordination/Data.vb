' Holds serializable, UI-side copies of satellite or earth-station notices: a notice plus its
' child records (straps, NGMA entries, plan straps, AP30B reference aggregates and beams). A
' notice is built either from a FilingData.NoticeData, converting each child collection, or from
' another cNoticeData, cloning each child. Every child is attached through the notice's Add
' methods, which set its Parent back-reference; ToStringWithChildren on the child classes
' dereferences it. The notice also computes orbital distances to another notice, caches its
' frequencies and service classes gathered from its beams, and builds or refreshes a TreeNode that
' carries the notice in its Tag.
Namespace Coordination

    <Serializable()> Partial Public Class Data

        <Serializable()> Public Class cNoticeData
            Implements interfaceData, ICloneable

            ''' <summary>
            ''' These defaults hold only after the parameterless constructor, which gives a
            ''' placeholder Geo notice; the other two constructors overwrite most of them, and a
            ''' null tolerance or position from the source replaces the default.
            ''' </summary>
            Public NoticeID As Integer? = 1

            Public Admin As String = "G"

            Public NetworkOrganisation As String = ""

            Public EarthStationName As String = ""

            Public SatelliteNetworkName As String = "TESTSAT"

            Public NotificationReason As ZendaDor.FilingData.NoticeData.typNotificationReason = FilingData.NoticeData.typNotificationReason.C

            ''' <summary>
            ''' When this is Nothing on either notice, CalculateGeoCentricAngle and
            ''' CalculateOrbitalSeparation return Nothing instead of a distance.
            ''' </summary>
            Public OrbitalPosition As Single? = 0.0

            ''' <summary>
            ''' Added to OrbitalPosition to get the eastern edge of the notice's orbital arc in
            ''' CalculateGeoCentricAngle; a Nothing value counts as zero there.
            ''' </summary>
            Public LongitudinalToleranceEast As Single? = 0.05

            ''' <summary>
            ''' Subtracted from OrbitalPosition to get the western edge of the arc; a Nothing value
            ''' counts as zero in CalculateGeoCentricAngle.
            ''' </summary>
            Public LongitudinalToleranceWest As Single? = 0.05

            Public EarthStationLocation As System.Drawing.PointF? = Nothing

            Public NoticeType As ZendaDor.FilingData.NoticeData.typNoticeType = ZendaDor.FilingData.NoticeData.typNoticeType.Geo

            ''' <summary>
            ''' Left Nothing by the parameterless constructor, which IsFSSPlan reads as True.
            ''' </summary>
            Public Provision As String

            Public PlanID As ZendaDor.FilingData.NoticeData.typPlanID = ZendaDor.FilingData.NoticeData.typPlanID.None

            Public PlanCode As ZendaDor.FilingData.NoticeExtraData.typPlanCode = ZendaDor.FilingData.NoticeExtraData.typPlanCode.None

            ''' <summary>
            ''' Free slot for the caller; neither constructor nor Clone copies it, so a cloned
            ''' notice starts with Tag empty.
            ''' </summary>
            Public Tag As Object

            ''' <summary>
            ''' Add through AddStrap and the matching Add methods so each child gets its Parent set;
            ''' adding to the list directly leaves Parent as Nothing.
            ''' </summary>
            Public Straps As New List(Of cStrapData)

            Public NGMAs As New List(Of cNGMAData)

            Public PlanStraps As New List(Of cPlanStrapData)

            Public AP30BRefSitAggs As New List(Of cAP30BRefSitAggData)


            Public Beams As New List(Of cBeamData)

            Public Sub New()

            End Sub

            ''' <summary>
            ''' Converts a filing notice, copying its scalar fields and wrapping each element of its
            ''' child collections in the matching data class.
            ''' </summary>
            Public Sub New(ByVal notice As FilingData.NoticeData)
                Me.NoticeID = notice.NoticeID

                Me.Admin = notice.Admin()

                Me.NetworkOrganisation = notice.NetworkOrganisation()

                Me.EarthStationName = notice.EarthStationName()

                Me.EarthStationLocation = notice.EarthStationLocation

                Me.SatelliteNetworkName = notice.SatelliteNetworkName

                Me.NotificationReason = notice.NotificationReason()

                Me.OrbitalPosition = notice.OrbitalPosition()

                ' A notice without GeoData gets Nothing for both tolerances, not the 0.05
                ' defaults, so CalculateGeoCentricAngle then treats them as zero.
                Me.LongitudinalToleranceEast = If(notice.GeoData Is Nothing, Nothing, notice.GeoData.LongitudinalToleranceEast())
                Me.LongitudinalToleranceWest = If(notice.GeoData Is Nothing, Nothing, notice.GeoData.LongitudinalToleranceWest())

                Me.NoticeType = notice.NoticeType()

                Me.Provision = notice.Provision()

                Me.PlanID = notice.PlanID()

                ' Without extra data PlanCode stays at its default of None.
                If notice.NoticeExtraData IsNot Nothing Then
                    Me.PlanCode = notice.NoticeExtraData.PlanCode()
                End If


                For Each obj In notice.PlanStrap
                    Me.AddPlanStrap(New cPlanStrapData(obj))
                Next

                For Each obj In notice.AP30B_Ref_Agg
                    Me.AddAP30BRefSitAgg(New cAP30BRefSitAggData(obj))
                Next

                For Each obj In notice.Strap
                    Me.AddStrap(New cStrapData(obj))
                Next

                For Each obj In notice.NGMA
                    Me.AddNGMA(New cNGMAData(obj))
                Next

                ' Both the satellite beams and the earth-station antennas end up in the one Beams
                ' list, built through different cBeamData constructors that also receive the
                ' notice.
                For Each obj In notice.Beams
                    Me.AddBeam(New cBeamData(notice, obj))
                Next

                For Each obj In notice.EarthStationAntennas
                    Me.AddBeam(New cBeamData(notice, obj))
                Next

            End Sub

            ''' <summary>
            ''' Copy constructor behind Clone: scalar fields are copied, each child is cloned and
            ''' reattached to the new notice, and the frequency and service-class caches start empty
            ''' so the copy rebuilds them from its own beams.
            ''' </summary>
            Public Sub New(ByVal obj As cNoticeData)
                With obj
                    Me.NoticeID = .NoticeID
                    Me.Admin = .Admin
                    Me.NetworkOrganisation = .NetworkOrganisation
                    Me.EarthStationName = .EarthStationName
                    Me.SatelliteNetworkName = .SatelliteNetworkName
                    Me.EarthStationLocation = .EarthStationLocation

                    Me.NotificationReason = .NotificationReason
                    Me.OrbitalPosition = .OrbitalPosition
                    Me.LongitudinalToleranceEast = .LongitudinalToleranceEast
                    Me.LongitudinalToleranceWest = .LongitudinalToleranceWest
                    Me.NoticeType = .NoticeType
                    Me.Provision = .Provision
                    Me.PlanID = .PlanID
                    Me.PlanCode = .PlanCode

                    ' A list can be Nothing on the source after deserialization or direct
                    ' assignment, so each list is checked and a Nothing list simply yields an
                    ' empty list here.
                    If .Beams IsNot Nothing Then
                        For Each beam In .Beams
                            Me.AddBeam(beam.Clone())
                        Next
                    End If
                    If .Straps IsNot Nothing Then
                        For Each item In .Straps
                            Me.AddStrap(item.Clone())
                        Next
                    End If
                    If .NGMAs IsNot Nothing Then
                        For Each item In .NGMAs
                            Me.AddNGMA(item.Clone())
                        Next
                    End If
                    If .PlanStraps IsNot Nothing Then
                        For Each item In .PlanStraps
                            Me.AddPlanStrap(item.Clone())
                        Next
                    End If
                    If .AP30BRefSitAggs IsNot Nothing Then
                        For Each item In .AP30BRefSitAggs
                            ' Builds the copy with the copy constructor directly;
                            ' cAP30BRefSitAggData.Clone does the same, so the result is identical.
                            Me.AddAP30BRefSitAgg(New cAP30BRefSitAggData(item))
                        Next
                    End If

                End With
            End Sub

            ''' <summary>
            ''' Returns the smallest angular gap between the two notices' orbital arcs, each arc
            ''' being position minus west tolerance to position plus east tolerance, or 0 when the
            ''' arcs overlap.
            ''' </summary>
            Public Function CalculateGeoCentricAngle(ByVal other As cNoticeData) As Single?
                If Me.OrbitalPosition.HasValue AndAlso other.OrbitalPosition.HasValue Then
                    Dim westTol As Single? = Me.LongitudinalToleranceWest
                    ' A missing tolerance narrows that side of the arc to the bare position
                    ' instead of making the result Nothing.
                    If Not westTol.HasValue Then westTol = 0.0
                    Dim eastTol As Single? = Me.LongitudinalToleranceEast
                    If Not eastTol.HasValue Then eastTol = 0.0
                    Dim otherWestTol As Single? = other.LongitudinalToleranceWest
                    If Not otherWestTol.HasValue Then otherWestTol = 0.0
                    Dim otherEastTol As Single? = other.LongitudinalToleranceEast
                    If Not otherEastTol.HasValue Then otherEastTol = 0.0

                    Dim posAW As Single = Me.OrbitalPosition.Value - westTol.Value
                    Dim posAE As Single = Me.OrbitalPosition.Value + eastTol.Value
                    Dim posBW As Single = other.OrbitalPosition.Value - otherWestTol.Value
                    Dim posBE As Single = other.OrbitalPosition.Value + otherEastTol.Value

                    ' Example: A at 10 with tolerances 0.05 gives 9.95 to 10.05, B at 12 gives
                    ' 11.95 to 12.05; 9.95 < 12.05 holds but 10.05 > 11.95 fails, so the arcs are
                    ' apart. The test uses the raw longitudes with no wrap around 360.
                    If posAW < posBE AndAlso posAE > posBW Then
                        'The orbits are overlapping
                        Return 0.0
                    Else
                        ' Continuing the example, the west-to-east gap is |9.95 - 12.05| = 2.1 and
                        ' the east-to-west gap is |10.05 - 11.95| = 1.9, so 1.9 is returned;
                        ' OrbitalSeparation wraps each gap to at most 180.
                        Dim orbWW As Double = Me.OrbitalSeparation(posAW, posBE)
                        Dim orbEE As Double = Me.OrbitalSeparation(posAE, posBW)
                        Return CSng(Math.Min(orbWW, orbEE))
                    End If

                Else
                    ' Nothing signals that either notice lacks an orbital position.
                    Return Nothing
                End If
            End Function


            ''' <summary>
            ''' Centre-to-centre separation of the two orbital positions, ignoring tolerances;
            ''' Nothing when either position is missing.
            ''' </summary>
            Public Function CalculateOrbitalSeparation(ByVal other As cNoticeData) As Single?
                If Me.OrbitalPosition.HasValue AndAlso other.OrbitalPosition.HasValue Then
                    Return CSng(Me.OrbitalSeparation(Me.OrbitalPosition.Value, other.OrbitalPosition.Value))
                Else
                    Return Nothing
                End If
            End Function

            ''' <summary>
            ''' Shortest way round the circle between two longitudes: 350 and 10 differ by 340,
            ''' which exceeds 180, so 20 is returned; 30 and 100 give 70 directly.
            ''' </summary>
            Private Function OrbitalSeparation(ByVal posA As Double, ByVal posB As Double) As Double
                Dim val As Double = Math.Abs(posA - posB)
                If val > 180.0 Then
                    Return 360.0 - val
                Else
                    Return val
                End If
            End Function

            ''' <summary>
            ''' Decided only by Provision being Nothing; any Provision string, even an empty one,
            ''' makes this False.
            ''' </summary>
            Public Function IsFSSPlan() As Boolean
                Return (Me.Provision Is Nothing)
            End Function

            Private _ToFrequencies As Frequencies

            ''' <summary>
            ''' Built on first read as the union of every group's frequencies over all beams, then
            ''' cached; beams or groups added later are not reflected in the cached result.
            ''' </summary>
            Public ReadOnly Property ToFrequencies() As Frequencies
                Get
                    If Me._ToFrequencies Is Nothing Then
                        Me._ToFrequencies = New Frequencies

                        For Each beam In Me.Beams
                            For Each group In beam.Groups
                                ' Union returns the combined set, which is reassigned so each
                                ' group's frequencies accumulate into the cache.
                                Me._ToFrequencies = Me._ToFrequencies.Union(group.Freq)
                            Next
                        Next


                        Return Me._ToFrequencies
                    Else
                        Return Me._ToFrequencies
                    End If
                End Get
            End Property


            Private _ToServiceClasses As List(Of FilingData.ServiceClassData.typClass) = Nothing
            ''' <summary>
            ''' Lazily collects the distinct service classes of every group in every beam, in
            ''' first-seen order, and caches the list; later changes to beams are not picked up, and
            ''' callers share and can modify the cached list.
            ''' </summary>
            Public ReadOnly Property ToServiceClasses() As List(Of FilingData.ServiceClassData.typClass)
                Get
                    If Me._ToServiceClasses Is Nothing Then
                        Me._ToServiceClasses = New List(Of FilingData.ServiceClassData.typClass)

                        For Each beam In Me.Beams
                            For Each group In beam.Groups
                                For Each serviceClass In group.ServiceClasses
                                    ' Contains is a linear scan, keeping each class once at the
                                    ' cost of quadratic time in the number of distinct classes.
                                    If Not Me._ToServiceClasses.Contains(serviceClass) Then
                                        Me._ToServiceClasses.Add(serviceClass)
                                    End If
                                Next
                            Next
                        Next


                        Return Me._ToServiceClasses
                    Else
                        Return Me._ToServiceClasses
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Clones through the copy constructor, so children are cloned and reparented while Tag
            ''' and the caches are not carried over.
            ''' </summary>
            Public Function Clone() As cNoticeData
                Return New cNoticeData(Me)
            End Function


            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function


            ''' <summary>
            ''' The node's Tag holds this notice so a tree selection leads back to it; the image
            ''' keys must exist in the tree's ImageList. Throws like ToString for an unknown notice
            ''' type.
            ''' </summary>
            Public Function ToNode() As System.Windows.Forms.TreeNode
                Dim obj As New System.Windows.Forms.TreeNode(Me.ToString)
                obj.Tag = Me

                If IsEarthStation() Then
                    obj.ImageKey = "ES"
                    obj.SelectedImageKey = "ES"
                Else
                    obj.ImageKey = "SAT"
                    obj.SelectedImageKey = "SAT"
                End If

                Return obj
            End Function

            ''' <summary>
            ''' Call after editing fields that ToString uses, since node text is not refreshed on
            ''' its own.
            ''' </summary>
            Public Sub UpdateNode(ByVal node As System.Windows.Forms.TreeNode)
                node.Text = Me.ToString
                node.Tag = Me
            End Sub


            ''' <summary>
            ''' Sets Parent before adding; adding the same object to a second notice moves its
            ''' Parent there while it stays in both lists.
            ''' </summary>
            Public Sub AddPlanStrap(ByVal obj As cPlanStrapData)
                obj.Parent = Me
                Me.PlanStraps.Add(obj)
            End Sub

            Public Sub AddAP30BRefSitAgg(ByVal obj As cAP30BRefSitAggData)
                obj.Parent = Me
                Me.AP30BRefSitAggs.Add(obj)
            End Sub

            Public Sub AddStrap(ByVal obj As cStrapData)
                obj.Parent = Me
                Me.Straps.Add(obj)
            End Sub

            Public Sub AddNGMA(ByVal obj As cNGMAData)
                obj.Parent = Me
                Me.NGMAs.Add(obj)
            End Sub

            Public Sub AddBeam(ByVal obj As cBeamData)
                obj.Parent = Me
                Me.Beams.Add(obj)
            End Sub

            Public Overrides Function ToString() As String
                If IsEarthStation() Then
                    Return Me.NoticeID.ToString & ", " & Me.EarthStationName & ", " & Me.SatelliteNetworkName & " (" & Me.NotificationReason.ToString & ")"
                Else
                    Return Me.NoticeID.ToString & ", " & Me.SatelliteNetworkName & " (" & Me.NotificationReason.ToString & ")"
                End If

            End Function

            Public Function ToStringWithChildren() As String Implements interfaceData.ToStringWithChildren
                Return Me.ToString
            End Function


            ''' <summary>
            ''' Matches group and frequency together. With VB nullable comparison a Nothing on
            ''' either side gives Nothing, which If treats as False, so an entry or argument with a
            ''' missing value never matches, even when both are Nothing.
            ''' </summary>
            Public Function RetrievePlanStrapsFromDownlink(ByVal grpDn As Integer?, ByVal freqDn As Single?) As List(Of cPlanStrapData)
                Dim list As New List(Of cPlanStrapData)

                For Each planStrap In Me.PlanStraps
                    If planStrap.GrpDn = grpDn AndAlso planStrap.FreqDn = freqDn Then list.Add(planStrap)
                Next

                Return list
            End Function

            ''' <summary>
            ''' Uplink counterpart of RetrievePlanStrapsFromDownlink, with the same rule that a
            ''' Nothing group or frequency never matches.
            ''' </summary>
            Public Function RetrievePlanStrapsFromUplink(ByVal grpUp As Integer?, ByVal freqUp As Single?) As List(Of cPlanStrapData)
                Dim list As New List(Of cPlanStrapData)

                For Each planStrap In Me.PlanStraps
                    If planStrap.GrpUp = grpUp AndAlso planStrap.FreqUp = freqUp Then list.Add(planStrap)
                Next

                Return list
            End Function

            ''' <summary>
            ''' Geo and NonGeo count as satellite notices and the three listed planned or non-GSO
            ''' types as earth stations; any other type throws, which ToString, ToStringWithChildren
            ''' and ToNode then propagate.
            ''' </summary>
            Private Function IsEarthStation() As Boolean
                Select Case Me.NoticeType
                    Case FilingData.NoticeData.typNoticeType.Geo, FilingData.NoticeData.typNoticeType.NonGeo
                        Return False
                    Case FilingData.NoticeData.typNoticeType.Gso_Planned, FilingData.NoticeData.typNoticeType.Non_Gso_Area_served, FilingData.NoticeData.typNoticeType.Non_Gso_Circle
                        Return True
                    Case Else
                        Throw New Exception("Unknown notice type")
                End Select
            End Function


        End Class

        ''' <summary>
        ''' AP30B reference aggregate record keyed by uplink group, downlink group and sequence
        ''' point, with its frequency band and reference aggregate value.
        ''' </summary>
        <Serializable()> Public Class cAP30BRefSitAggData
            Implements interfaceData, ICloneable

            Public GrpUp As Integer? = Nothing

            Public GrpDn As Integer? = Nothing

            Public SeqPt As Integer? = Nothing

            Public FreqBand As String = ""

            Public RefSitAgg As Single? = Nothing

            ''' <summary>
            ''' Set by cNoticeData.AddAP30BRefSitAgg; the copy constructors leave it Nothing.
            ''' </summary>
            Public Parent As cNoticeData = Nothing

            Public Sub New()

            End Sub


            ''' <summary>
            ''' Maps the filing record's field names onto the short names used here.
            ''' </summary>
            Public Sub New(ByVal obj As FilingData.AP30BRefAggData)
                With obj
                    Me.GrpUp = .GroupID_Up
                    Me.GrpDn = .GroupID_Down
                    Me.SeqPt = .SequencePoint
                    Me.FreqBand = .FreqBand
                    Me.RefSitAgg = .ReferenceAggCI
                End With
            End Sub

            ''' <summary>
            ''' Copies the values but not Parent, so the owning notice must reattach the copy.
            ''' </summary>
            Public Sub New(ByVal obj As cAP30BRefSitAggData)
                With obj
                    Me.GrpUp = .GrpUp
                    Me.GrpDn = .GrpDn
                    Me.SeqPt = .SeqPt
                    Me.FreqBand = .FreqBand
                    Me.RefSitAgg = .RefSitAgg
                End With
            End Sub

            Public Overrides Function ToString() As String
                Return Me.GrpUp.ToString & " - " & Me.GrpDn.ToString & " - " & Me.SeqPt.ToString & " - " & Me.FreqBand.ToString
            End Function

            ''' <summary>
            ''' Prefixes the parent notice's text; throws when Parent is Nothing, so call only after
            ''' the record was added to a notice.
            ''' </summary>
            Public Function ToStringWithChildren() As String Implements interfaceData.ToStringWithChildren
                Return Me.Parent.ToString & " / " & Me.ToString
            End Function

            Public Function Clone() As cAP30BRefSitAggData
                Return New cAP30BRefSitAggData(Me)
            End Function


            Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function

        End Class

        ''' <summary>
        ''' Plan strap linking an uplink group and frequency to a downlink group and frequency;
        ''' cNoticeData.RetrievePlanStrapsFromUplink and RetrievePlanStrapsFromDownlink search
        ''' these.
        ''' </summary>
        <Serializable()> Public Class cPlanStrapData
            Implements interfaceData, ICloneable


            Public GrpUp As Integer? = Nothing

            Public GrpDn As Integer? = Nothing

            Public FreqUp As Single? = Nothing

            Public FreqDn As Single? = Nothing

            Public ExOp As Integer? = Nothing

            Public AggTolerance As Single? = Nothing

            ''' <summary>
            ''' Set by cNoticeData.AddPlanStrap; copies leave it Nothing until reattached.
            ''' </summary>
            Public Parent As cNoticeData = Nothing


            Public Sub New()

            End Sub

            Public Sub New(ByVal obj As FilingData.PlanStrapData)
                With obj
                    Me.GrpUp = .GroupID_Up
                    Me.GrpDn = .GroupID_Down
                    Me.FreqUp = .Freq_Up
                    Me.FreqDn = .Freq_Down
                    Me.ExOp = .ExOp
                    Me.AggTolerance = .AggTolerance
                End With
            End Sub

            ''' <summary>
            ''' Copies every value except Parent.
            ''' </summary>
            Public Sub New(ByVal obj As cPlanStrapData)
                With obj
                    Me.GrpUp = .GrpUp
                    Me.GrpDn = .GrpDn
                    Me.FreqUp = .FreqUp
                    Me.FreqDn = .FreqDn
                    Me.ExOp = .ExOp
                    Me.AggTolerance = .AggTolerance
                End With
            End Sub

            ''' <summary>
            ''' A Nothing group id renders as an empty string, giving for example " - 5".
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.GrpUp.ToString & " - " & Me.GrpDn.ToString
            End Function

            ''' <summary>
            ''' Needs Parent set, otherwise it throws.
            ''' </summary>
            Public Function ToStringWithChildren() As String Implements interfaceData.ToStringWithChildren
                Return Me.Parent.ToString & " / " & Me.ToString
            End Function

            Public Function Clone() As cPlanStrapData
                Return New cPlanStrapData(Me)
            End Function


            Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function

        End Class

        ''' <summary>
        ''' Strap record naming the uplink and downlink beams and their frequencies, identified by
        ''' StrapID.
        ''' </summary>
        <Serializable()> Public Class cStrapData
            Implements interfaceData, ICloneable

            ''' <summary>
            ''' Defaults apply only to the parameterless constructor; both copying constructors
            ''' overwrite all five values.
            ''' </summary>
            Public StrapID As Integer? = 1

            Public BeamUp As String = "BEAM"

            Public BeamDown As String = "BEAM"

            Public FreqUp As Single? = 5850.0

            Public FreqDown As Single? = 3400.0

            '--- Notice
            Public Parent As cNoticeData = Nothing

            Public Sub New()

            End Sub

            Public Sub New(ByVal obj As FilingData.StrapData)
                Me.StrapID = obj.StrapID
                Me.BeamUp = obj.BeamUp
                Me.BeamDown = obj.BeamDown
                Me.FreqUp = obj.FreqUp
                Me.FreqDown = obj.FreqDown
            End Sub


            ''' <summary>
            ''' Copies every value except Parent, which AddStrap sets on the new owner.
            ''' </summary>
            Public Sub New(ByVal obj As cStrapData)
                Me.StrapID = obj.StrapID
                Me.BeamUp = obj.BeamUp
                Me.BeamDown = obj.BeamDown
                Me.FreqUp = obj.FreqUp
                Me.FreqDown = obj.FreqDown
            End Sub

            Public Overrides Function ToString() As String
                Return Me.StrapID.ToString
            End Function

            ''' <summary>
            ''' Needs Parent set, otherwise it throws.
            ''' </summary>
            Public Function ToStringWithChildren() As String Implements interfaceData.ToStringWithChildren
                Return Me.Parent.ToString & " / " & Me.ToString
            End Function

            Public Function Clone() As cStrapData
                Return New cStrapData(Me)
            End Function
            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function


        End Class


        ''' <summary>
        ''' NGMA record spanning StrapID_From to StrapID_To with low and high noise temperature and
        ''' gain values and an earth-station name.
        ''' </summary>
        <Serializable()> Public Class cNGMAData
            Implements interfaceData, ICloneable


            Public NGMAID As Integer? = 1

            Public StrapID_From As Integer? = Nothing

            Public StrapID_To As Integer? = Nothing

            ''' <summary>
            ''' Defaults apply only to the parameterless constructor; the other two constructors
            ''' copy every value from their source.
            ''' </summary>
            Public NoiseTemperature_Low As Integer? = 100

            Public Gain_Low As Single? = 0.0

            Public NoiseTemperature_High As Integer? = 100

            Public Gain_High As Single? = 0.0

            Public EarthStationName As String = ""

            '--- Notice
            Public Parent As cNoticeData = Nothing

            Public Sub New()

            End Sub

            Public Sub New(ByVal obj As FilingData.NGMAData)
                Me.NGMAID = obj.NGMAID
                Me.StrapID_From = obj.StrapID_From
                Me.StrapID_To = obj.StrapID_To
                Me.NoiseTemperature_Low = obj.NoiseTemperature_Low
                Me.NoiseTemperature_High = obj.NoiseTemperature_High
                Me.Gain_Low = obj.Gain_Low
                Me.Gain_High = obj.Gain_High
                Me.EarthStationName = obj.EarthStationName
            End Sub

            ''' <summary>
            ''' Copies every value except Parent, which AddNGMA sets on the new owner.
            ''' </summary>
            Public Sub New(ByVal obj As cNGMAData)
                Me.NGMAID = obj.NGMAID
                Me.StrapID_From = obj.StrapID_From
                Me.StrapID_To = obj.StrapID_To
                Me.NoiseTemperature_Low = obj.NoiseTemperature_Low
                Me.NoiseTemperature_High = obj.NoiseTemperature_High
                Me.Gain_Low = obj.Gain_Low
                Me.Gain_High = obj.Gain_High
                Me.EarthStationName = obj.EarthStationName
            End Sub

            ''' <summary>
            ''' Needs Parent set, otherwise it throws.
            ''' </summary>
            Public Function ToStringWithChildren() As String Implements interfaceData.ToStringWithChildren
                Return Me.Parent.ToString & " / " & Me.ToString
            End Function

            Public Overrides Function ToString() As String
                Return Me.NGMAID.ToString
            End Function

            Public Function Clone() As cNGMAData
                Return New cNGMAData(Me)
            End Function

            Public Function ICloneAble_Clone() As Object Implements ICloneable.Clone
                Return Me.Clone
            End Function

        End Class


        <Serializable()> Partial Public Class cBeamData
            Implements interfaceData, ICloneable

            ''' <summary>
            ''' Read by cNoticeData.ToFrequencies and ToServiceClasses, which walk each group's Freq
            ''' and ServiceClasses.
            ''' </summary>
            Public Groups As New List(Of cGroupData)

            Private _ToFrequencies As Frequencies

            Public Sub New()

            End Sub

        End Class

    End Class

End Namespace
