' Defines downlink power-flux-density limits, each pairing an applicability test with a limit
' function. CanApply inspects the interferer group (and, for the Resolution 553 cases, the victim
' group too) and returns True with an empty message, or False with a message naming the first test
' that failed. PFDLimitInsideReferenceBandwidth turns geometry into a piecewise limit. The Article
' 21.16 cases use the angle of arrival worked out from the result's satellite longitude and
' earth-station location. The Resolution 553 cases use the geocentric angle between the two
' groups' grandparent objects. When that geometry cannot be computed, it throws LimitException.
' Resolution553_554LimitList bundles three limits and clones them as a unit.
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.PFD_DownlinkGSO

Namespace PFD_Downlink_Limits

    ''' <summary>
    ''' Applies when the interferer group overlaps the 31.8–32.3 GHz range and carries the
    ''' SpaceResearch class. Its limit rises linearly with angle of arrival between two flat levels.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit24
        Inherits StandardFixed

        ''' <summary>
        ''' The constructor is the only place the reference bandwidth is set. Clone copies just
        ''' Name, Description and blnEnabled, so a clone always gets this value back from the
        ''' constructor.
        ''' </summary>
        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 24)"
            Me.Description = "31.8 - 32.3 GHz. Space research service."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' The frequency test runs before the service test, so an interferer failing both reports
        ''' the frequency message. iGroup is dereferenced with no Nothing check, so callers must
        ''' always supply an interferer. vGroup is not read.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            ' The bounds are the description's GHz figures written out in full (31.8 GHz as
            ' 31800000000). Keep the two in step when editing.
            Dim InterfererFreqRange As New Frequency(31800000000, 32300000000)
            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                ' Contains only asks whether SpaceResearch is among the group's classes. Any other
                ' classes carried alongside it do not block the match.
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.SpaceResearch) Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Three regions: flat at -120 up to 5 degrees, a ramp of 0.75 per degree, then flat at
        ''' -105 from 25 degrees on. The ramp reaches exactly -105 at 25, so the curve has no step.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                ' An angle of exactly 5 takes this flat branch and an angle of exactly 25 falls to
                ' the Else branch. Both boundaries give the same value as the neighbouring ramp
                ' end.
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -120
                ElseIf MyAngleOfArrival.Value < 25 Then
                    ' Worked example: an angle of 15 gives -120 + 0.75 × 10 = -112.5.
                    PFD = -120 + (0.75 * (MyAngleOfArrival.Value - 5))
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                ' No default limit is returned when the angle cannot be computed. Callers must
                ' catch LimitException to tell "no geometry" apart from a real limit.
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        ''' <summary>
        ''' Returns a fresh instance of the same case with the name, description and enabled flag
        ''' copied. Every other setting comes from the constructor.
        ''' </summary>
        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit24
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        ''' <summary>
        ''' All eight Article 21.16 classes return True here. The two Resolution 553 classes do not
        ''' override this method.
        ''' </summary>
        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' The Article 21.16 classes return consecutive values from 623 to 630, in the order they
        ''' appear. The Resolution 553 pair returns 700 and 701.
        ''' </summary>
        Public Overrides Function SortOrder() As Integer
            Return 623
        End Function
    End Class

    ''' <summary>
    ''' Same shape as Case 24, but it tests 32.3–33 GHz against the InterSatellite class and uses a
    ''' lower curve.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit25
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 25)"
            Me.Description = "32.3 - 33 GHz. Inter-satellite service."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' Like Case 24, this has no Nothing guard on iGroup and ignores vGroup. It fails first on
        ''' frequency, then on service.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim InterfererFreqRange As New Frequency(32300000000, 33000000000)
            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.InterSatellite) Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Flat at -135 up to 5 degrees, then rises 1 per degree to -115 at 25 degrees and stays
        ''' there. Example: an angle of 10 gives -135 + 5 = -130.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -135
                ElseIf MyAngleOfArrival.Value < 25 Then
                    ' The slope of 1 over the 20-degree span is what makes the ramp meet the -115
                    ' of the Else branch exactly at 25 degrees.
                    PFD = -135 + (MyAngleOfArrival.Value - 5)
                Else
                    PFD = -115
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit25
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 624
        End Function
    End Class

    ''' <summary>
    ''' Applies to interferers in 37–38 GHz with the SpaceResearch class. Unlike Cases 24 and 25, it
    ''' first checks the interferer's object chain and notice type.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit27
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 27)"
            Me.Description = "37 - 38 GHz. Space research service for geostationary-satellite orbit."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' iGroup, its Parent and its Parent.Parent must all exist before NoticeType can be read. A
        ''' missing link at any level gives the same "Interferer data required" message. After the
        ''' notice-type test, the frequency and service tests run as in Case 24.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing Then
                If iGroup.Parent IsNot Nothing Then
                    If iGroup.Parent.Parent IsNot Nothing Then
                        ' The test passes when the grandparent's notice type is either Geo or
                        ' NonGeo. Any other notice type gets the message on the matching Else
                        ' branch.
                        If iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.Geo OrElse iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                            Dim InterfererFreqRange As New Frequency(37000000000, 38000000000)
                            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.SpaceResearch) Then
                                    strMessage = ""
                                    Return True
                                Else
                                    strMessage = "Does not apply to interferer services"
                                End If
                            Else
                                strMessage = "Does not apply to interferer frequency range"
                            End If
                        Else
                            strMessage = "Only applies to geostationary interferer notices"
                        End If
                    Else
                        strMessage = "Interferer data required"
                    End If
                Else
                    strMessage = "Interferer data required"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Flat at -125 up to 5 degrees, rises 1 per degree, and is flat at -105 from 25 degrees.
        ''' Example: an angle of 15 gives -125 + 10 = -115.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -125
                ElseIf MyAngleOfArrival.Value < 25 Then
                    PFD = -125 + (MyAngleOfArrival.Value - 5)
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit27
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 625
        End Function
    End Class

    ''' <summary>
    ''' Applies to interferers in 37.5–40 GHz that carry any of five listed service classes. It uses
    ''' the same object-chain and notice-type guards as Case 27.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit29
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 29)"
            Me.Description = "37.5 - 40 GHz. Fixed satellite, Mobile-satellite services for geostationary-satellite orbit."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' The guard chain matches Case 27 exactly. Only the frequency range and the service test
        ''' differ.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing Then
                If iGroup.Parent IsNot Nothing Then
                    If iGroup.Parent.Parent IsNot Nothing Then
                        If iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.Geo OrElse iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo Then
                            Dim InterfererFreqRange As New Frequency(37500000000, 40000000000)
                            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                                ' The list is rebuilt on every call. Adding or removing a class
                                ' here changes which interferers match, with no effect on the
                                ' other cases.
                                Dim ApplicableInterfererServices As New List(Of FilingData.ServiceClassData.typClass)
                                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.FSS)
                                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.MSS)
                                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.Metereological)
                                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.EarthExploration)
                                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.InterSatellite)
                                ' Intersect keeps the classes shared by both collections. A count
                                ' above zero means the interferer carries at least one listed
                                ' class, so a group with several matching classes still passes
                                ' only once.
                                If iGroup.ServiceClasses.Intersect(ApplicableInterfererServices).Count() > 0 Then
                                    strMessage = ""
                                    Return True
                                Else
                                    strMessage = "Does not apply to interferer services"
                                End If
                            Else
                                strMessage = "Does not apply to interferer frequency range"
                            End If
                        Else
                            strMessage = "Only applies to geostationary interferer notices"
                        End If
                    Else
                        strMessage = "Interferer data required"
                    End If
                Else
                    strMessage = "Interferer data required"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Four regions: flat at -127 up to 5 degrees, a steep ramp to -107 at 20, a shallow ramp
        ''' to -105 at 25, then flat. Example: an angle of 11 gives -127 + 8 = -119, and an angle of
        ''' 22 gives -107 + 0.8 = -106.2.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -127
                ElseIf MyAngleOfArrival.Value < 20 Then
                    ' 1.3333333333333333 is 4/3, the slope that climbs 20 over the 15 degrees from
                    ' 5 to 20. It ends at -107, where the next segment starts.
                    PFD = -127 + (1.3333333333333333 * (MyAngleOfArrival.Value - 5))
                ElseIf MyAngleOfArrival.Value < 25 Then
                    ' The second ramp climbs 2 over 5 degrees, so it reaches -105 at 25 and joins
                    ' the flat Else value.
                    PFD = -107 + (0.4 * (MyAngleOfArrival.Value - 20))
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit29
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 626
        End Function
    End Class

    ''' <summary>
    ''' Applies to interferers overlapping 40–40.5 GHz that carry the FSS class. It has no
    ''' object-chain or notice-type guard.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit30
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 30)"
            Me.Description = "40 - 40.5 GHz. Fixed-satellite service."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' iGroup must not be Nothing, because its Freq is read without a check.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim InterfererFreqRange As New Frequency(40000000000, 40500000000)
            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Flat at -115 up to 5 degrees, then a 0.5-per-degree ramp to -105 at 25 degrees. Example:
        ''' an angle of 9 gives -115 + 2 = -113.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -115
                ElseIf MyAngleOfArrival.Value < 25 Then
                    PFD = -115 + (0.5 * (MyAngleOfArrival.Value - 5))
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit30
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 627
        End Function
    End Class

    ''' <summary>
    ''' Applies to interferers overlapping 40.5–42 GHz that carry FSS, BSS_TV or BSS_Sound. It has
    ''' no notice-type guard.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit32
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 32)"
            Me.Description = "40.5 - 42 GHz. Fixed-satellite, Broadcasting-satellite services for geostationary-satellite orbit."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' Any one of the three classes is enough, tested through Intersect as in Case 29. iGroup
        ''' is read without a Nothing check.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim InterfererFreqRange As New Frequency(40500000000, 42000000000)
            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                Dim ApplicableInterfererServices As New List(Of FilingData.ServiceClassData.typClass)
                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.FSS)
                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.BSS_TV)
                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.BSS_Sound)
                If iGroup.ServiceClasses.Intersect(ApplicableInterfererServices).Count() > 0 Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Two ramps: slope 1 from -120 at 5 degrees to -110 at 15, then slope 0.5 to -105 at 25.
        ''' Example: an angle of 20 gives -110 + 0.5 × 5 = -107.5.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -120
                ElseIf MyAngleOfArrival.Value < 15 Then
                    PFD = -120 + (MyAngleOfArrival.Value - 5)
                ElseIf MyAngleOfArrival.Value < 25 Then
                    PFD = -110 + (0.5 * (MyAngleOfArrival.Value - 15))
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit32
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 628
        End Function
    End Class

    ''' <summary>
    ''' Uses the same service set as Case 32 and the same curve as Case 29, over 42–42.5 GHz.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit34
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 34)"
            Me.Description = "42 - 42.5 GHz. Fixed-satellite, Broadcasting-satellite services for geostationary-satellite orbit."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' Identical to Case 32 except for the frequency bounds. A change to one does not carry to
        ''' the other, since each keeps its own copy.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim InterfererFreqRange As New Frequency(42000000000, 42500000000)
            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                Dim ApplicableInterfererServices As New List(Of FilingData.ServiceClassData.typClass)
                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.FSS)
                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.BSS_TV)
                ApplicableInterfererServices.Add(FilingData.ServiceClassData.typClass.BSS_Sound)
                If iGroup.ServiceClasses.Intersect(ApplicableInterfererServices).Count() > 0 Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If

            Return False
        End Function

        ''' <summary>
        ''' The same four-region curve as Case 29, duplicated here rather than shared. Example: an
        ''' angle of 23 gives -107 + 0.4 × 3 = -105.8.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -127
                ElseIf MyAngleOfArrival.Value < 20 Then
                    PFD = -127 + (1.3333333333333333 * (MyAngleOfArrival.Value - 5))
                ElseIf MyAngleOfArrival.Value < 25 Then
                    PFD = -107 + (0.4 * (MyAngleOfArrival.Value - 20))
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit34
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 629
        End Function
    End Class

    ''' <summary>
    ''' Applies to FSS interferers in any of three separate bands, built as a Frequencies collection
    ''' rather than a single Frequency range.
    ''' </summary>
    <Serializable>
    Public Class Article21_16Limit35
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Article 21.16 Limit (Case 35)"
            Me.Description = "47.5 - 47.9 GHz, 48.2 - 48.54 GHz, 49.44 - 50.2 GHz (all Region 1). Fixed-satellite service for geostationary-satellite orbit."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' The band list is built fresh on each call and wrapped in a Frequencies object with the
        ''' two extra constructor arguments shown. The overlap test then runs against that
        ''' collection rather than a single range.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            Dim BandList As New List(Of Frequency)
            BandList.Add(New Frequency(47500000000, 47900000000))
            BandList.Add(New Frequency(48200000000, 48540000000))
            BandList.Add(New Frequency(49440000000, 50200000000))
            Dim InterfererFreqRange As New Frequencies(BandList, True, 0)
            If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If

            Return False
        End Function

        ''' <summary>
        ''' The same curve as Case 30: -115 up to 5 degrees, rising 0.5 per degree to -105. Example:
        ''' an angle of 25 or more gives -105.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            Dim MyAngleOfArrival As Nullable(Of Single) = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
            If MyAngleOfArrival.HasValue Then
                If MyAngleOfArrival.Value <= 5 Then
                    PFD = -115
                ElseIf MyAngleOfArrival.Value < 25 Then
                    PFD = -115 + (0.5 * (MyAngleOfArrival.Value - 5))
                Else
                    PFD = -105
                End If
                Return PFD
            Else
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Article21_16Limit35
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 630
        End Function
    End Class

    ''' <summary>
    ''' A list of limits that carries its own name and description. It starts out holding Resolution
    ''' 553 Case A, Case B and the Resolution 554 limit, in that order.
    ''' </summary>
    <Serializable>
    Public Class Resolution553_554LimitList
        Inherits List(Of interfaceLimit)
        Implements interfaceLimitList

        ''' <summary>
        ''' Backing field for Name. It is set only through the property, including from the
        ''' constructor and Clone.
        ''' </summary>
        Private _Name As String

        Private _Description As String

        ''' <summary>
        ''' Each new list gets its own freshly built limit objects. Two lists built this way
        ''' therefore share no limit instances.
        ''' </summary>
        Public Sub New()
            Me.Name = "Resolution 553 / Resolution 554 Limits"
            Me.Description = "The coordination triggers detailed in Resolution 553 and Resolution 554"
            Dim limits As New List(Of interfaceLimit)
            limits.Add(New Resolution553LimitA())
            limits.Add(New Resolution553LimitB())
            limits.Add(New Resolution554Limit())
            Me.AddRange(limits.ToArray())
        End Sub

        Public Property Name As String Implements interfaceLimitList.Name
            Get
                Return Me._Name
            End Get
            Set(value As String)
                Me._Name = value
            End Set
        End Property

        Public Property Description As String Implements interfaceLimitList.Description
            Get
                Return Me._Description
            End Get
            Set(value As String)
                Me._Description = value
            End Set
        End Property

        ''' <summary>
        ''' The new list's constructor has already filled it with three default limits. Clear
        ''' removes them, so the copy holds exactly clones of this list's current items, in the same
        ''' order. Without Clear, those defaults would sit ahead of the cloned items. Each item is
        ''' cloned through its own Clone, so enabled flags carry over while the objects stay
        ''' separate.
        ''' </summary>
        Public Function Clone() As interfaceLimitList Implements interfaceLimitList.Clone
            Dim NewLimitList As New Resolution553_554LimitList
            With NewLimitList
                .Name = Me.Name
                .Description = Me.Description
                .Clear()
                For Each Limit As interfaceLimit In Me
                    .Add(Limit.Clone())
                Next
            End With

            Return NewLimitList
        End Function
    End Class

    ''' <summary>
    ''' Applies to BSS victim and interferer groups in 21.4–22 GHz. The limit is driven by the
    ''' geocentric angle between the victim's and interferer's grandparent objects.
    ''' </summary>
    <Serializable>
    Public Class Resolution553LimitA
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Resolution 553 Limit (Case A)"
            Me.Description = "This limit applies to determine whether coordination is necessary for BSS in Region 1 and 3 in the 21.4 - 22 GHz band with respect to other BSS networks (Case A)."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' Both object chains are checked down to the grandparent level, victim first, and the
        ''' geocentric angle must be computable. Then come the interferer-frequency test, the
        ''' victim-service test, the interferer-service test and finally the finding checks. Only
        ''' the interferer's frequency is tested against the band.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            If vGroup IsNot Nothing Then
                If vGroup.Parent IsNot Nothing Then
                    If vGroup.Parent.Parent IsNot Nothing Then
                        If iGroup IsNot Nothing Then
                            If iGroup.Parent IsNot Nothing Then
                                If iGroup.Parent.Parent IsNot Nothing Then
                                    ' If we can calculate an angle of site then check for a match
                                    If vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent).HasValue Then
                                        Dim InterfererFreqRange As New Frequency(21400000000, 22000000000)
                                        If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                                            If vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_TV) OrElse vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Sound) Then
                                                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_TV) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Sound) Then
                                                    ' Continue if the special provision applies to the interferer and not the victim
                                                    Select Case True
                                                        ' Select Case True runs the first Case whose
                                                        ' expression is True, so order matters here. An
                                                        ' interferer without an "E" finding is rejected at
                                                        ' once. A victim without "E" leads to the "N" test,
                                                        ' and a victim with "E" falls to Case Else.
                                                        Case iGroup.FindFinding("E") Is Nothing
                                                            strMessage = "Special Procedure of Resolution 553 does not apply to Interferer"
                                                        Case vGroup.FindFinding("E") Is Nothing
                                                            Select Case True
                                                                ' In this case the victim network has not got the special provisions of Resolution 553. If it is not already in the file then we need to request notification
                                                                Case vGroup.FindFinding("N") Is Nothing
                                                                    ' Case A returns True only when the interferer has
                                                                    ' "E" and the victim has neither "E" nor "N". Case B
                                                                    ' returns True for the remaining combinations with
                                                                    ' interferer "E", so for any pair passing the
                                                                    ' earlier tests exactly one of the two applies.
                                                                    strMessage = ""
                                                                    Return True
                                                                Case Else
                                                                    strMessage = "Victim Notification has been submitted"
                                                            End Select
                                                        Case Else
                                                            strMessage = "Special Procedure of Resolution 553 applies to Victim"
                                                    End Select
                                                Else
                                                    strMessage = "Does not apply to interferer services"
                                                End If
                                            Else
                                                strMessage = "Does not apply to victim services"
                                            End If
                                        Else
                                            strMessage = "Does not apply to interferer frequency range"
                                        End If
                                    Else
                                        strMessage = "No geocentric angular separation could be calculated"
                                    End If
                                Else
                                    strMessage = "Interferer data required"
                                End If
                            Else
                                strMessage = "Interferer data required"
                            End If
                        Else
                            strMessage = "Interferer data required"
                        End If
                    Else
                        strMessage = "Victim data required"
                    End If
                Else
                    strMessage = "Victim data required"
                End If
            Else
                strMessage = "Victim data required"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Repeats the Nothing checks from CanApply instead of relying on it having run, throwing
        ''' LimitException naming the missing side. The geocentric angle is recomputed here, not
        ''' reused from CanApply.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            If vGroup IsNot Nothing Then
                If vGroup.Parent IsNot Nothing Then
                    If vGroup.Parent.Parent IsNot Nothing Then
                        If iGroup IsNot Nothing Then
                            If iGroup.Parent IsNot Nothing Then
                                If iGroup.Parent.Parent IsNot Nothing Then
                                    Dim GeoCentricAngle As Nullable(Of Single) = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                                    If GeoCentricAngle.HasValue Then
                                        ' Six regions by geocentric angle: flat at -146.88, a
                                        ' squared segment, a logarithmic segment, another squared
                                        ' segment, another logarithmic segment, then flat at -105
                                        ' from 9.1 on. Example: an angle of 0.8 gives -150.2 + 9.3
                                        ' × 0.64 ≈ -144.25, and an angle of 2 gives -140.5 + 27.2
                                        ' × 0.301 ≈ -132.31.
                                        If GeoCentricAngle.Value < 0.6 Then
                                            PFD = -146.88
                                        ElseIf GeoCentricAngle.Value < 1.05 Then
                                            ' Math.Pow with exponent 2 squares the angle. At 0.6
                                            ' this gives about -146.85, close to the flat -146.88
                                            ' below it. At 1.05 it gives about -139.95, against
                                            ' about -139.92 from the next segment.
                                            PFD = (-150.2 + (9.3 * Math.Pow(GeoCentricAngle.Value, 2)))
                                        ElseIf GeoCentricAngle.Value < 2.65 Then
                                            PFD = (-140.5 + (27.2 * Math.Log10(GeoCentricAngle.Value)))
                                        ElseIf GeoCentricAngle.Value < 4.35 Then
                                            ' At 2.65 this gives about -128.97, matching the log
                                            ' segment's roughly -128.99. At 4.35 it gives about
                                            ' -113.50, against roughly -113.54 from the next
                                            ' segment.
                                            PFD = (-138.1 + (1.3 * Math.Pow(GeoCentricAngle.Value, 2)))
                                        ElseIf GeoCentricAngle.Value < 9.1 Then
                                            ' Just below 9.1 this evaluates to about -105.17, so
                                            ' stepping to the flat -105 raises the limit by under
                                            ' 0.2.
                                            PFD = (-130.2 + (26.1 * Math.Log10(GeoCentricAngle.Value)))
                                        Else
                                            PFD = -105
                                        End If

                                        Return PFD
                                    Else
                                        Throw New LimitException("No geocentric angular separation could be calculated")
                                    End If
                                Else
                                    Throw New LimitException("No Interferer data was found")
                                End If
                            Else
                                Throw New LimitException("No Interferer data was found")
                            End If
                        Else
                            Throw New LimitException("No Interferer data was found")
                        End If
                    Else
                        Throw New LimitException("No Victim data was found")
                    End If
                Else
                    Throw New LimitException("No Victim data was found")
                End If
            Else
                Throw New LimitException("No Victim data was found")
            End If
        End Function

        ''' <summary>
        ''' Both Resolution 553 cases return True, consistent with their guards rejecting a missing
        ''' victim.
        ''' </summary>
        Public Overrides Function RequireVictim() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Copies name, description and enabled flag. Nothing else is stored per instance to carry
        ''' over.
        ''' </summary>
        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Resolution553LimitA
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        ''' <summary>
        ''' Case A sorts at 700, directly before Case B at 701.
        ''' </summary>
        Public Overrides Function SortOrder() As Integer
            Return 700
        End Function
    End Class

    ''' <summary>
    ''' Shares Case A's applicability tests up to the finding checks and uses the same curve shape.
    ''' Every segment sits 3 lower, and the last logarithmic segment runs to 12 instead of 9.1.
    ''' </summary>
    <Serializable>
    Public Class Resolution553LimitB
        Inherits StandardFixed

        Public Sub New()
            Me.Name = "Resolution 553 Limit (Case B)"
            Me.Description = "This limit applies to determine whether coordination is necessary for BSS in Region 1 and 3 in the 21.4 - 22 GHz band with respect to other BSS networks (Case B)."
            Me.PFD_ReferenceBandwidth = 1000
        End Sub

        ''' <summary>
        ''' Differs from Case A only in which finding combinations return True. Every other
        ''' rejection message is the same.
        ''' </summary>
        Public Overrides Function CanApply(vGroup As cGroupData, iGroup As cGroupData, ByRef strMessage As String) As Boolean
            If vGroup IsNot Nothing Then
                If vGroup.Parent IsNot Nothing Then
                    If vGroup.Parent.Parent IsNot Nothing Then
                        If iGroup IsNot Nothing Then
                            If iGroup.Parent IsNot Nothing Then
                                If iGroup.Parent.Parent IsNot Nothing Then
                                    ' If we can calculate an angle of site then check for a match
                                    If vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent).HasValue Then
                                        Dim InterfererFreqRange As New Frequency(21400000000, 22000000000)
                                        If iGroup.Freq.IsOverlap(InterfererFreqRange) Then
                                            If vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_TV) OrElse vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Sound) Then
                                                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_TV) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Sound) Then
                                                    ' Continue if the special provision applies to the interferer and not the victim
                                                    Select Case True
                                                        ' An interferer without "E" is rejected. When the
                                                        ' victim lacks "E", this case applies only if the
                                                        ' victim has "N". When the victim has "E", it
                                                        ' applies outright. This is the complement of Case
                                                        ' A's single accepting branch.
                                                        Case iGroup.FindFinding("E") Is Nothing
                                                            strMessage = "Special Procedure of Resolution 553 does not apply to Interferer"
                                                        Case vGroup.FindFinding("E") Is Nothing
                                                            Select Case True
                                                                ' In this case the victim network has not got the special provisions of Resolution 553. If it is not already in the file then we need to request notification
                                                                Case vGroup.FindFinding("N") Is Nothing
                                                                    strMessage = "Victim Notification has not been submitted"
                                                                Case Else
                                                                    strMessage = ""
                                                                    Return True
                                                            End Select
                                                        Case Else
                                                            strMessage = ""
                                                            Return True
                                                    End Select
                                                Else
                                                    strMessage = "Does not apply to interferer services"
                                                End If
                                            Else
                                                strMessage = "Does not apply to victim services"
                                            End If
                                        Else
                                            strMessage = "Does not apply to interferer frequency range"
                                        End If
                                    Else
                                        strMessage = "No geocentric angular separation could be calculated"
                                    End If
                                Else
                                    strMessage = "Interferer data required"
                                End If
                            Else
                                strMessage = "Interferer data required"
                            End If
                        Else
                            strMessage = "Interferer data required"
                        End If
                    Else
                        strMessage = "Victim data required"
                    End If
                Else
                    strMessage = "Victim data required"
                End If
            Else
                strMessage = "Victim data required"
            End If

            Return False
        End Function

        ''' <summary>
        ''' Same guards and exceptions as Case A. Example: an angle of 2 gives -143.5 + 27.2 × 0.301
        ''' ≈ -135.31, 3 below Case A at the same angle.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(vGroup As cGroupData, iGroup As cGroupData, obj As Result) As Double
            If vGroup IsNot Nothing Then
                If vGroup.Parent IsNot Nothing Then
                    If vGroup.Parent.Parent IsNot Nothing Then
                        If iGroup IsNot Nothing Then
                            If iGroup.Parent IsNot Nothing Then
                                If iGroup.Parent.Parent IsNot Nothing Then
                                    Dim GeoCentricAngle As Nullable(Of Single) = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                                    If GeoCentricAngle.HasValue Then
                                        If GeoCentricAngle.Value < 0.6 Then
                                            PFD = -149.88
                                        ElseIf GeoCentricAngle.Value < 1.05 Then
                                            PFD = (-153.2 + (9.3 * Math.Pow(GeoCentricAngle.Value, 2)))
                                        ElseIf GeoCentricAngle.Value < 2.65 Then
                                            PFD = (-143.5 + (27.2 * Math.Log10(GeoCentricAngle.Value)))
                                        ElseIf GeoCentricAngle.Value < 4.35 Then
                                            PFD = (-141.1 + (1.3 * Math.Pow(GeoCentricAngle.Value, 2)))
                                        ElseIf GeoCentricAngle.Value < 12 Then
                                            ' Extending this segment to 12 changes the result near
                                            ' 9.1. For example, 9.1 gives about -108.17 here,
                                            ' where Case A is already flat at -105. At 12 this
                                            ' reaches about -105.03, just under the flat value.
                                            PFD = (-133.2 + (26.1 * Math.Log10(GeoCentricAngle.Value)))
                                        Else
                                            PFD = -105
                                        End If

                                        Return PFD
                                    Else
                                        Throw New LimitException("No geocentric angular separation could be calculated")
                                    End If
                                Else
                                    Throw New LimitException("No Interferer data was found")
                                End If
                            Else
                                Throw New LimitException("No Interferer data was found")
                            End If
                        Else
                            Throw New LimitException("No Interferer data was found")
                        End If
                    Else
                        Throw New LimitException("No Victim data was found")
                    End If
                Else
                    Throw New LimitException("No Victim data was found")
                End If
            Else
                Throw New LimitException("No Victim data was found")
            End If
        End Function

        ''' <summary>
        ''' Signals that a victim group is required, matching the victim checks above.
        ''' </summary>
        Public Overrides Function RequireVictim() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Returns a new Case B carrying over the name, description and enabled flag.
        ''' </summary>
        Public Overrides Function Clone() As interfaceLimit
            Dim NewLimit As New Resolution553LimitB
            NewLimit.Name = Me.Name
            NewLimit.Description = Me.Description
            NewLimit.blnEnabled = Me.blnEnabled
            Return NewLimit
        End Function

        ''' <summary>
        ''' Sorts immediately after Case A's 700.
        ''' </summary>
        Public Overrides Function SortOrder() As Integer
            Return 701
        End Function
    End Class

End Namespace
