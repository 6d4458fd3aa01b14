' Holds the downlink PFD limits that coordination results are checked against, and the container
' that groups them. LimitList keeps built-in groups of limits plus user-added single limits. It
' turns them into tree nodes for display, rebuilds itself from a tree, flattens everything into
' one list, and deep-copies. StandardFixed sets the evaluation pattern: scale the result's PFD
' into the limit's reference bandwidth, get the limit, then Delta subtracts and Pass tests for a
' non-negative margin. Subclasses override the limit, the CanApply filters, ApplicableRegion and
' SortOrder. Several subclasses write PFD and PFD_ReferenceBandwidth while computing the limit, so
' the limit must be computed before the in-band PFD is read.
Namespace PFD_Downlink_Limits

#Region "Definitions"

''' <summary>
''' Container for every limit the user can choose. Grouped lists and standalone custom limits are
''' kept apart so the tree shows groups as parents and custom limits at top level.
''' </summary>
<Serializable()> _
Public Class LimitList

    ''' <summary>
    ''' Each entry is a named group. The built-in groups also inherit List(Of interfaceLimit), which
    ''' is how their member limits are reached.
    ''' </summary>
    Public Data As List(Of interfaceLimitList)
    ''' <summary>
    ''' Standalone limits not belonging to any group, such as StandardFixed or CustomAngleOfArrival
    ''' instances.
    ''' </summary>
    Public CustomData As List(Of interfaceLimit)

    Public Sub New()
        Data = New List(Of interfaceLimitList)
        CustomData = New List(Of interfaceLimit)
    End Sub

    ''' <summary>
    ''' Discards any custom limits and current groups, then adds a fresh default group of each kind.
    ''' The order of the Add calls sets the order of parent nodes in ToNodes and of limits in
    ''' ToListofLimits.
    ''' </summary>
    Public Sub PopulateDefaultList()
        Data.Clear()
        CustomData.Clear()

        Data.Add(New Appendix5Table5_2List)
        Data.Add(New Appendix30Annex1List)
        Data.Add(New Appendix30Annex4List)
        Data.Add(New Appendix30BAnnex3List)
        Data.Add(New Article5FootnotesList)
        Data.Add(New Article21_16LimitList)
        Data.Add(New Resolution553_554LimitList)
    End Sub

    ''' <summary>
    ''' Produces one parent node per group, with a checked child node per member limit, followed by
    ''' one top-level node per custom limit. Each node's Tag holds the object itself, which is what
    ''' FromNodes reads back.
    ''' </summary>
    Public Function ToNodes() As List(Of TreeNode)
        Dim lstTN As New List(Of TreeNode)
        For Each LimitList As interfaceLimitList In Data
            Dim tnLimitList As New TreeNode(LimitList.Name)
            tnLimitList.Tag = LimitList
            ' Groups are enumerated through their List(Of interfaceLimit) base. A group that does
            ' not inherit it still gets a parent node, but with no children.
            If TypeOf LimitList Is List(Of interfaceLimit) Then
                For Each Limit In CType(LimitList, List(Of interfaceLimit))
                    Dim tnLimit As New TreeNode(Limit.Name & " - " & Limit.Description)
                    tnLimit.Tag = Limit
                    tnLimit.Checked = Limit.blnEnabled
                    tnLimitList.Nodes.Add(tnLimit)
                Next
            End If
            lstTN.Add(tnLimitList)
        Next
        ' Custom limits become top-level nodes, not children, so FromNodes can tell them apart by
        ' Tag type.
        For Each Limit In CustomData
            Dim tnCustom As New TreeNode(Limit.Name & " - " & Limit.Description)
            tnCustom.Tag = Limit
            tnCustom.Checked = Limit.blnEnabled
            lstTN.Add(tnCustom)
        Next
        Return lstTN
    End Function

    ''' <summary>
    ''' Rebuilds both lists from the top-level nodes of the tree in their current order, keeping the
    ''' same Tag objects rather than copies. Child nodes are not visited, and nodes whose Tag is
    ''' neither type are dropped.
    ''' </summary>
    Public Sub FromNodes(ByVal tree As TreeView)
        Data.Clear()
        CustomData.Clear()

        For Each tn As TreeNode In tree.Nodes
            If TypeOf tn.Tag Is interfaceLimitList Then Data.Add(tn.Tag)
            If TypeOf tn.Tag Is interfaceLimit Then CustomData.Add(tn.Tag)
        Next
    End Sub

    ''' <summary>
    ''' Flattens every group member and then every custom limit into one list, in stored order.
    ''' blnEnabled is not checked here, so disabled limits are included.
    ''' </summary>
    Public Function ToListofLimits() As List(Of interfaceLimit)
        Dim result As New List(Of interfaceLimit)
        For Each LimitList As interfaceLimitList In Data
            If TypeOf LimitList Is List(Of interfaceLimit) Then
                result.AddRange(CType(LimitList, List(Of interfaceLimit)))
            End If
        Next
        For Each Limit In CustomData
            result.Add(Limit)
        Next
        Return result
    End Function

#Region "Clone"
    ''' <summary>
    ''' Deep copy: each group and each custom limit is copied through its own Clone, so changing the
    ''' copy's limits leaves this instance's limits untouched.
    ''' </summary>
    Public Shadows Function Clone() As LimitList
        Dim copy As New LimitList

        ' The Nothing check guards against a list field set to Nothing from outside, since the
        ' fields are public. In that case the copy keeps its own empty list.
        If Data IsNot Nothing AndAlso Data.Count > 0 Then
            For Each LimitList As interfaceLimitList In Data
                copy.Data.Add(LimitList.Clone)
            Next
        End If

        If CustomData IsNot Nothing AndAlso CustomData.Count > 0 Then
            For Each Limit As interfaceLimit In CustomData
                copy.CustomData.Add(Limit.Clone)
            Next
        End If

        Return copy
    End Function
#End Region

End Class

''' <summary>
''' Base limit: a fixed PFD in a fixed reference bandwidth that applies everywhere. Subclasses
''' change the limit value, the bandwidth or the applicability tests, and reuse Delta and Pass.
''' </summary>
<Serializable()> _
Public Class StandardFixed
    Implements interfaceLimit
    Implements IComparable

    ''' <summary>
    ''' Default limit of -114 in a reference bandwidth of 1000. The bandwidth is multiplied by 1000
    ''' before the logarithm in PFDInsideReferenceBandwidth. Subclasses overwrite both in their
    ''' constructors or while evaluating.
    ''' </summary>
    Public PFD As Double = -114
    Public PFD_ReferenceBandwidth As Double = 1000

#Region "Constructors"
    ''' <summary>
    ''' Derived constructors run this first through the implicit base call, so every subclass starts
    ''' enabled and then replaces Name and Description.
    ''' </summary>
    Public Sub New()
        Name = "Fixed Limit"
        Description = "A custom, user-defined, fixed PFD limit"
        blnEnabled = True
    End Sub

    Public Sub New(ByVal _PFD As Double, ByVal _PFD_ReferenceBandwidth As Double)
        Name = "Fixed Limit"
        Description = "A custom, user-defined, fixed PFD limit"
        blnEnabled = True

        PFD = _PFD
        PFD_ReferenceBandwidth = _PFD_ReferenceBandwidth
    End Sub
#End Region

#Region "Variables"

    Private _Name As String
    Public Property Name() As String Implements interfaceLimit.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String Implements interfaceLimit.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Private _blnEnabled As Boolean
    Public Property blnEnabled() As Boolean Implements interfaceLimit.blnEnabled
        Get
            Return _blnEnabled
        End Get
        Set(ByVal value As Boolean)
            _blnEnabled = value
        End Set
    End Property

#End Region

#Region "Functions"
    ''' <summary>
    ''' Gives the result's PFD as it falls in one reference bandwidth, reading the
    ''' PFD_ReferenceBandwidth field at call time. Subclasses that change that field must do so
    ''' before this runs.
    ''' </summary>
    Public Overridable Function PFDInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double Implements interfaceLimit.PFDInsideReferenceBandwidth
        With objResult
            ' When the carrier is no wider than the reference bandwidth, the whole carrier fits
            ' inside it and the total PFD is used unchanged.
            If .NecessaryBandwidth > PFD_ReferenceBandwidth Then
                ' In-band power from the spectral density: with bandwidth 4 this adds
                ' 10*log10(4000), about 36.02 dB, to PSD. With 1000 it adds 60 dB.
                Dim lngRB_PFD = .PSD + 10 * Math.Log10(PFD_ReferenceBandwidth * 1000)
                ' If total power exceeds the in-band power, the density form (PFDd) is scaled the
                ' same way. For example, PFDd -170 in bandwidth 4 gives about -133.98. Otherwise
                ' the total PFD is returned as is.
                If .Power > lngRB_PFD Then
                    Return .PFDd + 10 * Math.Log10(PFD_ReferenceBandwidth * 1000)
                Else
                    Return .PFD
                End If
            Else
                Return .PFD
            End If
        End With
    End Function

    ''' <summary>
    ''' The fixed limit is returned as stored. Overrides compute a value and usually store it in PFD
    ''' as well.
    ''' </summary>
    Public Overridable Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double Implements interfaceLimit.PFDLimitInsideReferenceBandwidth
        Return PFD
    End Function

    Public Overridable Function ReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double Implements interfaceLimit.ReferenceBandwidth
        Return PFD_ReferenceBandwidth
    End Function

    ''' <summary>
    ''' Margin of the limit over the actual in-band PFD. The limit is evaluated first (left
    ''' operand), which matters for subclasses that set PFD_ReferenceBandwidth while computing it.
    ''' Example: limit -114, actual -120 gives 6.
    ''' </summary>
    Public Overridable Function Delta(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double Implements interfaceLimit.Delta
        Return PFDLimitInsideReferenceBandwidth(vGroup, iGroup, objResult) - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)
    End Function

    ''' <summary>
    ''' A margin of exactly zero passes; only an actual PFD above the limit fails.
    ''' </summary>
    Public Overridable Function Pass(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Boolean Implements interfaceLimit.Pass
        Return (Delta(vGroup, iGroup, objResult) >= 0)
    End Function

    ''' <summary>
    ''' Copies through the two-argument constructor, then restores Name, Description and blnEnabled,
    ''' which that constructor resets to defaults.
    ''' </summary>
    Public Overridable Function Clone() As interfaceLimit Implements interfaceLimit.Clone
        Return New StandardFixed(PFD, PFD_ReferenceBandwidth) With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
    End Function

    ''' <summary>
    ''' All three CanApply overloads accept everything here and clear the message. Subclasses narrow
    ''' them, by band or by earth-station location.
    ''' </summary>
    Public Overridable Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean Implements interfaceLimit.CanApply
        strMessage = ""
        Return True
    End Function

    Public Overridable Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As PointF, ByRef strMessage As String) As Boolean Implements interfaceLimit.CanApply
        strMessage = ""
        Return True
    End Function

    Public Overridable Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result, ByRef strMessage As String) As Boolean Implements interfaceLimit.CanApply
        strMessage = ""
        Return True
    End Function

    ''' <summary>
    ''' No region by default. The Note subclasses return a built service area instead.
    ''' </summary>
    Public Overridable Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA Implements interfaceLimit.ApplicableRegion
        Return Nothing
    End Function

    Public Overridable Function RequireVictim() As Boolean Implements interfaceLimit.RequireVictim
        Return False
    End Function

    Public Overridable Function AllowArticle21SteerableMethod() As Boolean Implements interfaceLimit.AllowArticle21SteerableMethod
        Return False
    End Function

    ''' <summary>
    ''' Primary sort key in CompareTo: 0 for plain fixed limits, 1 for custom angle limits, 50 and
    ''' up for the table triggers.
    ''' </summary>
    Public Overridable Function SortOrder() As Integer Implements interfaceLimit.SortOrder
        Return 0
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Orders by SortOrder and breaks ties by Name, so same-kind limits sort alphabetically.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        If TypeOf obj Is StandardFixed Then
            Dim strd As StandardFixed = obj
            Dim thisOrder As Integer = SortOrder()
            Dim thatOrder As Integer = strd.SortOrder()
            If thisOrder = thatOrder Then
                Return Name.CompareTo(strd.Name)
            Else
                Return thisOrder.CompareTo(thatOrder)
            End If
        Else
            ' Objects that are not StandardFixed compare as equal to anything.
            Return 0
        End If
    End Function

#End Region

End Class

''' <summary>
''' User-defined limit that varies linearly with the angle of arrival between two breakpoints and is
''' flat outside them.
''' </summary>
<Serializable()> _
Public Class CustomAngleOfArrival
    Inherits StandardFixed

    ''' <summary>
    ''' Defaults: -129 at or below 5 degrees and -114 at or above 25 degrees.
    ''' </summary>
    Public PFD1 As Double = -129
    Public Angle1 As Double = 5
    Public PFD2 As Double = -114
    Public Angle2 As Double = 25

    Public Sub New()
        Name = "Custom Angle of Arrival Limit"
        Description = "A custom, user-defined, angle of arrival PFD limit"
    End Sub

    ''' <summary>
    ''' Piecewise linear limit that is also written to the PFD field. With the defaults the slope is
    ''' 15/20 = 0.75 per degree, so 15 degrees gives -129 + 10*0.75 = -121.5.
    ''' </summary>
    Public Function PFDByAngleOfArrival(ByVal sngAngle As Single) As Double
        If sngAngle <= Angle1 Then
            PFD = PFD1
        Else
            ' This branch is reached only when Angle1 < angle < Angle2, so Angle2 - Angle1 is
            ' positive there. Equal or reversed breakpoints never divide by zero; they go straight
            ' to PFD2.
            If sngAngle < Angle2 Then
                Dim Slope As Double = (PFD2 - PFD1) / (Angle2 - Angle1)
                PFD = PFD1 + (sngAngle - Angle1) * Slope
            Else
                PFD = PFD2
            End If
        End If
        Return PFD
    End Function

    ''' <summary>
    ''' Recomputes the limit from the geometry on every call. The angle is nullable, and a missing
    ''' angle is reported as a LimitException rather than a silent value.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        Dim sngAngle = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
        If sngAngle IsNot Nothing Then
            PFD = PFDByAngleOfArrival(sngAngle)
            Return PFD
        Else
            Throw New LimitException("No angle of arrival could be calculated")
        End If
    End Function

    ''' <summary>
    ''' The object initializer copies the breakpoints and bandwidth. PFD is left at its default
    ''' because it is recomputed before use.
    ''' </summary>
    Public Overrides Function Clone() As interfaceLimit
        Return New CustomAngleOfArrival With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled,
                                              .PFD1 = PFD1, .Angle1 = Angle1, .PFD2 = PFD2, .Angle2 = Angle2,
                                              .PFD_ReferenceBandwidth = PFD_ReferenceBandwidth}
    End Function

    Public Overrides Function SortOrder() As Integer
        Return 1
    End Function

End Class

''' <summary>
''' Raised by limits that cannot evaluate a result, such as when no angle of arrival is available.
''' </summary>
<Serializable()> _
Public Class LimitException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

    ''' <summary>
    ''' Deserialization constructor, so the exception can be rebuilt from serialized data.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
#End Region


#Region "ITU-R RR Article 5, Appendix 5"

#Region "Table 5-2"

''' <summary>
''' Built-in group of the Table 5-2 coordination triggers. It is itself the list of its limits, and
''' Name and Description label its tree node.
''' </summary>
<Serializable()> _
Public Class Appendix5Table5_2List
    Inherits List(Of interfaceLimit)
    Implements interfaceLimitList

    ''' <summary>
    ''' Constructing the group also fills it with one instance of each trigger. Clone relies on
    ''' clearing this default content.
    ''' </summary>
    Public Sub New()
        Name = "Appendix 5, Table 5-2 Limits"
        Description = "The terrestrial coordination triggers detailed in Appendix 5, Table 5-2"

        Dim tmpList As New List(Of interfaceLimit)
        tmpList.Add(New Appendix5Table5_2Limit1a)
        tmpList.Add(New Appendix5Table5_2Limit1b)
        tmpList.Add(New Appendix5Table5_2Limit1bNote4_1)
        tmpList.Add(New Appendix5Table5_2Limit1bNote4_2)
        tmpList.Add(New Appendix5Table5_2Limit1bNote4_3)
        tmpList.Add(New Appendix5Table5_2Limit1bNote8)
        tmpList.Add(New Appendix5Table5_2Limit2a)
        tmpList.Add(New Appendix5Table5_2Limit2b)
        tmpList.Add(New Appendix5Table5_2Limit3a)
        tmpList.Add(New Appendix5Table5_2Limit3b)
        tmpList.Add(New Appendix5Table5_2Limit4)
        tmpList.Add(New Appendix5Table5_2Limit5)

        AddRange(tmpList.ToArray)
    End Sub

    Private _Name As String
    Public Property Name() As String Implements interfaceLimitList.Name
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String Implements interfaceLimitList.Description
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    ''' <summary>
    ''' A new group is built, which fills it with defaults. It is then cleared and refilled with
    ''' clones of this group's own limits, so edited settings carry over and nothing is duplicated.
    ''' </summary>
    Public Function Clone() As interfaceLimitList Implements interfaceLimitList.Clone

        Dim NewList As New Appendix5Table5_2List

        With NewList
            .Name = Name
            .Description = Description

            .Clear()
            For Each strd In Me
                .Add(strd.Clone)
            Next
        End With

        Return NewList

    End Function

End Class

''' <summary>
''' Case 1a: two angle-dependent triggers, one in bandwidth 4 and one in bandwidth 1000. Evaluation
''' keeps whichever leaves more margin.
''' </summary>
<Serializable()> _
Public Class Appendix5Table5_2Limit1a
    Inherits StandardFixed

    Public Sub New()
        Name = "Appendix 5, Table 5-2 Coordination Trigger (Case 1a)"
        Description = "Coordination trigger in the 1518 - 1525 MHz band with respect to terrestrial services (analogue FS telephony)."
    End Sub

    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        ' 1518000000 to 1525000000 Hz is the 1518-1525 MHz band; the limit applies only if the
        ' interferer's frequency range overlaps it.
        Dim AFTelephonyBand As New Frequency(1518000000, 1525000000)
        If iGroup.Freq.IsOverlap(AFTelephonyBand) Then
            strMessage = ""
            Return True
        Else
            strMessage = "Does not apply to interferer frequency range"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Computes both candidate limits and the margin of each against the in-band PFD. It then
    ''' leaves PFD and PFD_ReferenceBandwidth set to the winner, so the later Delta and
    ''' ReferenceBandwidth calls see a matching pair.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double
        Dim calc1 = PFDLimitInsideReferenceBandwidth1(vGroup, iGroup, objResult)
        ' The bandwidth is set before each PFDInsideReferenceBandwidth call because that method
        ' reads the field. Example: at 15 degrees the candidates are -141 and -123; with the total
        ' PFD at -150 both margins are 9 and 27.
        PFD_ReferenceBandwidth = 4
        Dim delta1 = calc1 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)
        Dim calc2 = PFDLimitInsideReferenceBandwidth2(vGroup, iGroup, objResult)
        PFD_ReferenceBandwidth = 1000
        Dim delta2 = calc2 - PFDInsideReferenceBandwidth(vGroup, iGroup, objResult)
        ' Ties go to the bandwidth-4 limit. In the example, 27 > 9, so -123 in bandwidth 1000 is
        ' kept.
        If delta1 >= delta2 Then
            PFD = calc1
            PFD_ReferenceBandwidth = 4
        Else
            PFD = calc2
            PFD_ReferenceBandwidth = 1000
        End If
        Return PFD
    End Function

    ''' <summary>
    ''' -146 at or below 5 degrees, rising 0.5 per degree to -136 at 25. The two middle formulas
    ''' meet the flat ends exactly, and the PFD field is overwritten as a side effect.
    ''' </summary>
    Private Function PFDLimitInsideReferenceBandwidth1(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        Dim sngAngle = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
        If sngAngle IsNot Nothing Then
            If sngAngle <= 5 Then
                PFD = -146
            Else
                If sngAngle <= 25 Then
                    PFD = -146 + 0.5 * (sngAngle - 5)
                Else
                    PFD = -136
                End If
            End If
            Return PFD
        Else
            Throw New LimitException("No angle of arrival could be calculated")
        End If
    End Function

    ''' <summary>
    ''' Same shape shifted 18 dB higher: -128 up to 5 degrees, -118 from 25. It matches the Case 1b
    ''' curve.
    ''' </summary>
    Private Function PFDLimitInsideReferenceBandwidth2(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        Dim sngAngle = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
        If sngAngle IsNot Nothing Then
            If sngAngle <= 5 Then
                PFD = -128
            Else
                If sngAngle <= 25 Then
                    PFD = -128 + 0.5 * (sngAngle - 5)
                Else
                    PFD = -118
                End If
            End If
            Return PFD
        Else
            Throw New LimitException("No angle of arrival could be calculated")
        End If
    End Function

    ''' <summary>
    ''' Only Name, Description and blnEnabled are copied; PFD and bandwidth are recomputed on
    ''' evaluation.
    ''' </summary>
    Public Overrides Function Clone() As interfaceLimit
        Return New Appendix5Table5_2Limit1a With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
    End Function

    Public Overrides Function SortOrder() As Integer
        Return 50
    End Function

End Class

''' <summary>
''' Case 1b: the angle-dependent curve from -128 to -118 in a fixed bandwidth of 1000.
''' </summary>
<Serializable()> _
Public Class Appendix5Table5_2Limit1b
    Inherits StandardFixed

    Public Sub New()
        Name = "Appendix 5, Table 5-2 Coordination Trigger (Case 1b)"
        Description = "Coordination trigger in the 1518 - 1525 MHz band with respect to terrestrial services (other cases FS telephony)."
        PFD_ReferenceBandwidth = 1000
    End Sub

    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        Dim AFTelephonyBand As New Frequency(1518000000, 1525000000)
        If iGroup.Freq.IsOverlap(AFTelephonyBand) Then
            strMessage = ""
            Return True
        Else
            strMessage = "Does not apply to interferer frequency range"
            Return False
        End If
    End Function

    ''' <summary>
    ''' At 25 degrees the middle formula gives -128 + 0.5*20 = -118, the same as the flat part, so
    ''' the boundary choice does not matter.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        Dim sngAngle = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
        If sngAngle IsNot Nothing Then
            If sngAngle <= 5 Then
                PFD = -128
            Else
                If sngAngle <= 25 Then
                    PFD = -128 + 0.5 * (sngAngle - 5)
                Else
                    PFD = -118
                End If
            End If
            Return PFD
        Else
            Throw New LimitException("No angle of arrival could be calculated")
        End If
    End Function

    Public Overrides Function Clone() As interfaceLimit
        Return New Appendix5Table5_2Limit1b With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
    End Function

    Public Overrides Function SortOrder() As Integer
        Return 51
    End Function

End Class

''' <summary>
''' Note 4.1: a fixed -150 in bandwidth 4 for the same band. It applies only to earth stations that
''' AdminLookup places under the administration code "J".
''' </summary>
<Serializable()> _
Public Class Appendix5Table5_2Limit1bNote4_1
    Inherits StandardFixed

    <NonSerialized()> _
    Dim cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA
    <NonSerialized()> _
    Dim cachedGroup As Coordination.Data.cGroupData

    Public Sub New()
        Name = "Appendix 5, Table 5-2 Coordination Trigger (Note 4.1)"
        Description = "Coordination trigger in the 1518 - 1525 MHz band with respect to terrestrial services (Note 4.1)."
        PFD = -150
        PFD_ReferenceBandwidth = 4
    End Sub

    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        Dim AFTelephonyBand As New Frequency(1518000000, 1525000000)
        If iGroup.Freq.IsOverlap(AFTelephonyBand) Then
            strMessage = ""
            Return True
        Else
            strMessage = "Does not apply to interferer frequency range"
            Return False
        End If
    End Function

    ''' <summary>
    ''' The location overload fails with a message when the lookup itself fails, and also when the
    ''' code differs.
    ''' </summary>
    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As PointF, ByRef strMessage As String) As Boolean
        Dim Country As String = ""
        If SharedRoutines.AdminLookup(pt, Country) Then
            If Country = "J" Then
                strMessage = ""
                Return True
            Else
                strMessage = "Earth Station not in territory of Japan"
            End If
        Else
            strMessage = "Unable to check location is in territory of notifying administration"
        End If
        Return False
    End Function

    Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
        ' The region is built from the iGroup of the call and reused while the same iGroup is
        ' passed again. It is not serialized, so it is rebuilt after deserialization and in clones.
        If cachedRegion Is Nothing OrElse cachedGroup IsNot iGroup Then
            cachedRegion = SharedRoutines.ConstructApplicableAreaByITUCode(iGroup, "J")
            cachedGroup = iGroup
        End If
        Return cachedRegion
    End Function

    Public Overrides Function Clone() As interfaceLimit
        Return New Appendix5Table5_2Limit1bNote4_1 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
    End Function

    Public Overrides Function SortOrder() As Integer
        Return 52
    End Function

End Class

<Serializable()> _
Public Class Appendix5Table5_2Limit1bNote4_2
    Inherits StandardFixed

    ''' <summary>
    ''' Administration codes accepted by this note, used both for the location test and for building
    ''' the applicable region. Unlike the cache fields, this list is serialized.
    ''' </summary>
    Dim lstAdmin As New List(Of String) From {"ARM", "AZE", "BLR", "RUS", "UZB", "KGZ", "UKR"}

    <NonSerialized()> _
    Dim cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA
    <NonSerialized()> _
    Dim cachedGroup As Coordination.Data.cGroupData

    Public Sub New()
        Name = "Appendix 5, Table 5-2 Coordination Trigger (Note 4.2)"
        Description = "Coordination trigger in the 1518 - 1525 MHz band with respect to terrestrial services (Note 4.2)."
        PFD = -140
        PFD_ReferenceBandwidth = 4
    End Sub

    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        Dim AFTelephonyBand As New Frequency(1518000000, 1525000000)
        If iGroup.Freq.IsOverlap(AFTelephonyBand) Then
            strMessage = ""
            Return True
        Else
            strMessage = "Does not apply to interferer frequency range"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Accepts the point only if its looked-up code is one of lstAdmin.
    ''' </summary>
    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As PointF, ByRef strMessage As String) As Boolean
        Dim Country As String = ""
        If SharedRoutines.AdminLookup(pt, Country) Then
            If lstAdmin.Contains(Country) Then
                strMessage = ""
                Return True
            Else
                strMessage = "Earth Station not in territory of applicable administrations"
            End If
        Else
            strMessage = "Unable to check location is in territory of notifying administration"
        End If
        Return False
    End Function

    Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
        ' Cached per iGroup, as in Note 4.1.
        If cachedRegion Is Nothing OrElse cachedGroup IsNot iGroup Then
            cachedRegion = SharedRoutines.ConstructApplicableAreaByITUCode(iGroup, lstAdmin)
            cachedGroup = iGroup
        End If
        Return cachedRegion
    End Function

    Public Overrides Function Clone() As interfaceLimit
        Return New Appendix5Table5_2Limit1bNote4_2 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
    End Function

    Public Overrides Function SortOrder() As Integer
        Return 53
    End Function

End Class

''' <summary>
''' Note 4.3: an angle-dependent curve in bandwidth 1000, restricted to earth stations whose
''' looked-up administration code is "NZL".
''' </summary>
<Serializable()> _
Public Class Appendix5Table5_2Limit1bNote4_3
    Inherits StandardFixed

    <NonSerialized()> _
    Dim cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA
    <NonSerialized()> _
    Dim cachedGroup As Coordination.Data.cGroupData

    Public Sub New()
        Name = "Appendix 5, Table 5-2 Coordination Trigger (Note 4.3)"
        Description = "Coordination trigger in the 1518 - 1525 MHz band with respect to terrestrial services (Note 4.3)."
        PFD_ReferenceBandwidth = 1000
    End Sub

    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        Dim AFTelephonyBand As New Frequency(1518000000, 1525000000)
        If iGroup.Freq.IsOverlap(AFTelephonyBand) Then
            strMessage = ""
            Return True
        Else
            strMessage = "Does not apply to interferer frequency range"
            Return False
        End If
    End Function

    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As PointF, ByRef strMessage As String) As Boolean
        Dim Country As String = ""
        If SharedRoutines.AdminLookup(pt, Country) Then
            If Country = "NZL" Then
                strMessage = ""
                Return True
            Else
                strMessage = "Earth Station not in territory of New Zealand"
            End If
        Else
            strMessage = "Unable to check location is in territory of notifying administration"
        End If
        Return False
    End Function

    Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
        ' Cached per iGroup, as in Note 4.1.
        If cachedRegion Is Nothing OrElse cachedGroup IsNot iGroup Then
            cachedRegion = SharedRoutines.ConstructApplicableAreaByITUCode(iGroup, "NZL")
            cachedGroup = iGroup
        End If
        Return cachedRegion
    End Function

    ''' <summary>
    ''' -138 up to 5 degrees, rising 0.65 per degree, reaching -138 + 0.65*20 = -125 at 25, then
    ''' flat at -125.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        Dim sngAngle = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
        If sngAngle IsNot Nothing Then
            If sngAngle <= 5 Then
                PFD = -138
            Else
                ' Using < here instead of <= gives the same -125 at exactly 25 degrees, since both
                ' branches agree there.
                If sngAngle < 25 Then
                    PFD = -138 + 0.65 * (sngAngle - 5)
                Else
                    PFD = -125
                End If
            End If
            Return PFD
        Else
            Throw New LimitException("No angle of arrival could be calculated")
        End If
    End Function

    Public Overrides Function Clone() As interfaceLimit
        Return New Appendix5Table5_2Limit1bNote4_3 With {.Name = Name, .Description = Description, .blnEnabled = blnEnabled}
    End Function

    Public Overrides Function SortOrder() As Integer
        Return 54
    End Function

End Class


#End Region

#End Region

End Namespace
