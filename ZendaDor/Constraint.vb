' Constraints that adjust a computed interference result, and the list-view rows that display
' them. A Constraint holds a name, an enabled flag, an optional ScopeList and one iCondition; the
' nested condition classes do the numeric work on a ResultDownlink, ResultUplink or ResultBI
' passed to them. Interferer caps lower iPSD and iPower by the same dB excess. Victim minimums
' raise vPSD and vPower by the shortfall. Off-axis masks clamp a gain, and the C/I conditions
' overwrite RequiredCI or RequiredCICap. When a PSD or power moves past a filed minimum or
' maximum, a warning goes into Messages and the adjusted value stays; Constraint.Applies merges
' the constraint's own scope with the condition's scope before testing data.
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.CI

''' <summary>
''' Marked Serializable, so each object reachable from its fields, including the condition in
''' objCondition and the ScopeList in objScope, must also be serializable for binary serialization
''' to succeed. Every nested condition class below carries the same attribute for that reason.
''' </summary>
<Serializable>
Public Class Constraint
    ''' <summary>
    ''' Shown in the first list column through ToString. It is also quoted inside every warning
    ''' message a condition adds, because each Apply method receives this Constraint as objSource
    ''' and reads objSource.Name.
    ''' </summary>
    Public Name As String = "New Constraint"
    ''' <summary>
    ''' Mirrored into ListViewItem.Checked by ToListItem and copied by Clone. Applies,
    ''' AppliesByFrequency and the conditions' Apply methods do not read it.
    ''' </summary>
    Public blnEnabled As Boolean = True
    ''' <summary>
    ''' Applies calls objCondition.Scope() without a Nothing check, so a condition must be assigned
    ''' before Applies is used. ToListItem, UpdateListItem and Clone accept Nothing and show
    ''' "(none)" or skip the copy.
    ''' </summary>
    Public objCondition As iCondition 'Condition within constraint satisfying Applies() this condition is true
    ''' <summary>
    ''' Nothing means unrestricted. AppliesByFrequency answers Yes, ToFrequencies returns the full
    ''' range, and the list column shows "(all)". Applies then relies only on the condition's own
    ''' scopes.
    ''' </summary>
    Public objScope As Scope.ScopeList

    ''' <summary>
    ''' With this constructor the object has the field defaults: name "New Constraint", enabled, no
    ''' condition and no scope. Callers assign objCondition afterwards.
    ''' </summary>
    Public Sub New()
        'default
    End Sub
    ''' <summary>
    ''' Builds a working scope list from the constraint's scope plus the condition's scopes, then
    ''' lets ScopeList.Applies decide. For example, a ConstraintDownlinkInterfererMaxPFD with
    ''' objScope Nothing still yields a list holding one Downlink-equals direction scope. Data from
    ''' another direction is then judged by that direction test alone.
    ''' </summary>
    Public Function Applies(ByVal objData As Object) As Scope.enumScopeApplies
        Dim objScopes As New Scope.ScopeList
        ' AddRange on the next line is applied to the list that Clone returns, not called on
        ' objScope directly. When objScope is Nothing, the freshly created empty list is used
        ' instead.
        If Me.objScope IsNot Nothing Then objScopes = Me.objScope.Clone()
        objScopes.AddRange(objCondition.Scope())

        ' Returns Yes when the combined list is Nothing. An empty list, for example an unscoped
        ' constraint whose condition returns an empty Scope list, is passed to ScopeList.Applies,
        ' which decides that case.
        If objScopes Is Nothing Then Return Scope.enumScopeApplies.Yes
        Return objScopes.Applies(objData)
    End Function
    ''' <summary>
    ''' Looks only at objScope and ignores the condition's scopes, unlike Applies. Nothing gives
    ''' Yes. An overlap between the scope's frequencies and freq gives Yes. Anything else gives No.
    ''' </summary>
    Public Function AppliesByFrequency(ByVal freq As Frequencies) As Scope.enumScopeApplies
        If Me.objScope Is Nothing Then Return Scope.enumScopeApplies.Yes
        If Me.objScope.ToFrequencies.IsOverlap(freq) Then Return Scope.enumScopeApplies.Yes
        Return Scope.enumScopeApplies.No
    End Function
    ''' <summary>
    ''' The frequency range a constraint covers. An unscoped constraint reports
    ''' Frequencies.FullRange, so it counts as overlapping every frequency for callers that compare
    ''' ranges.
    ''' </summary>
    Public Function ToFrequencies() As Frequencies
        If Me.objScope Is Nothing Then Return Frequencies.FullRange
        Return Me.objScope.ToFrequencies()
    End Function
    ''' <summary>
    ''' Builds a three-column row: constraint name, condition text and scope text, each passed as
    ''' both arguments of SubItem. lv supplies only the font. Tag holds the Constraint so a selected
    ''' row leads back to its object, and the checkbox shows blnEnabled.
    ''' </summary>
    Public Function ToListItem(ByVal lv As ListView) As ListViewItem
        Dim subitems As New List(Of ctrlListViewExtended.SubItem)

        ' ToString here is the overridden member below and returns Name.
        subitems.Add(New ctrlListViewExtended.SubItem(ToString, ToString))
        Dim conditionTXT As String = "(none)"
        If objCondition IsNot Nothing Then conditionTXT = objCondition.ToString
        subitems.Add(New ctrlListViewExtended.SubItem(conditionTXT, conditionTXT))
        Dim scopeTXT As String = "(all)"
        If objScope IsNot Nothing Then scopeTXT = objScope.ToString
        subitems.Add(New ctrlListViewExtended.SubItem(scopeTXT, scopeTXT))

        ' The row is created from the three subitems with the list's font. Tag and Checked are
        ' then set on the function's return variable, which is what the caller receives.
        ToListItem = New ctrlListViewExtended.Item("", subitems).ToItem(lv.Font)
        ToListItem.Tag = Me
        ToListItem.Checked = Me.blnEnabled
    End Function
    ''' <summary>
    ''' Refreshes the condition and scope columns in place after an edit. It needs a row with at
    ''' least three subitems, as produced by ToListItem, and a row already added to a ListView,
    ''' because obj.ListView.Font is read. Column 0 (the name) is not rewritten, so a rename is not
    ''' reflected by this call.
    ''' </summary>
    Public Sub UpdateListItem(ByVal obj As ListViewItem)
        Dim conditionTXT As String = "(none)"
        If objCondition IsNot Nothing Then conditionTXT = objCondition.ToString
        ' Index 1 is the condition column, matching the order in which ToListItem added its
        ' subitems.
        obj.SubItems(1) = New ctrlListViewExtended.SubItem(conditionTXT, conditionTXT).ToSubItem(obj, obj.ListView.Font)
        Dim scopeTXT As String = "(all)"
        If objScope IsNot Nothing Then scopeTXT = objScope.ToString
        ' Index 2 is the scope column; "(all)" marks an unscoped constraint, as in ToListItem.
        obj.SubItems(2) = New ctrlListViewExtended.SubItem(scopeTXT, scopeTXT).ToSubItem(obj, obj.ListView.Font)

        ' Tag is set again so the row points at this instance even if it previously held another
        ' Constraint.
        obj.Tag = Me
    End Sub
    ''' <summary>
    ''' Copies name and enabled flag and takes the condition and scope through their own Clone
    ''' methods. The nested condition Clone methods shown below each construct a new instance from
    ''' Data and their flag. Nothing in either field stays Nothing in the copy.
    ''' </summary>
    Public Function Clone() As Constraint
        Dim objNew As New Constraint
        With objNew
            .Name = Me.Name
            .blnEnabled = Me.blnEnabled
            If Me.objCondition IsNot Nothing Then .objCondition = Me.objCondition.Clone
            If Me.objScope IsNot Nothing Then .objScope = Me.objScope.Clone
        End With
        Return objNew
    End Function
    ''' <summary>
    ''' Used as the first list column and by ToListItem; it returns Name unchanged.
    ''' </summary>
    Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Returns a new default instance of each of the sixteen condition classes: downlink conditions
    ''' first, then uplink, then the two general C/I conditions. Each call builds fresh objects, so
    ''' a caller may edit the returned instances without affecting later calls.
    ''' </summary>
    Public Shared Function AvailableConstraints() As List(Of iCondition)
        Dim objList As New List(Of iCondition)
        objList.Add(New ConstraintDownlinkInterfererMaxEIRP)
        objList.Add(New ConstraintDownlinkInterfererMaxEIRPTowardGSO)
        objList.Add(New ConstraintDownlinkInterfererMaxPower)
        objList.Add(New ConstraintDownlinkInterfererMaxPFD)
        objList.Add(New ConstraintDownlinkVictimESOffAxisLimit)
        objList.Add(New ConstraintDownlinkVictimMinEIRP)
        objList.Add(New ConstraintDownlinkVictimMinPower)
        objList.Add(New ConstraintDownlinkVictimMinPFD)
        objList.Add(New ConstraintUplinkInterfererMaxOffAxisEIRP)
        objList.Add(New ConstraintUplinkInterfererMaxOffAxisEIRPPlusX)
        objList.Add(New ConstraintUplinkInterfererMaxPower)
        objList.Add(New ConstraintUplinkInterfererESOffAxisLimit)
        objList.Add(New ConstraintUplinkVictimMinEIRP)
        objList.Add(New ConstraintUplinkVictimMinPower)
        objList.Add(New ConstraintRequiredCICap)
        objList.Add(New ConstraintDigitalRequiredCI)
        Return objList
    End Function

    ''' <summary>
    ''' Caps interferer EIRP on a downlink, computed as transmit gain plus PSD (density mode) or
    ''' plus power. Only ApplyDown has a body, which matches its Downlink condition type. Scope
    ''' restricts it to downlink emissions.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkInterfererMaxEIRP
        Implements iCondition

        ''' <summary>
        ''' The cap, in dBW/Hz when blnDensity is set and in dBW otherwise, as ToString reports.
        ''' </summary>
        Public Data As Single = -10
        ''' <summary>
        ''' Chooses whether iPSD or iPower is added to the transmit gain when forming the EIRP that
        ''' is compared with Data.
        ''' </summary>
        Public blnDensity As Boolean = True
        'Interferer Max EIRP Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer Max EIRP / EIRP Density Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Used by Clone so the copy keeps both the limit and the density choice.
        ''' </summary>
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkInterfererMaxEIRP(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Downlink Interferer Max EIRP Density Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Downlink Interferer Max EIRP Limit = " & Data.ToString & " dBW"
            End If
        End Function
        ''' <summary>
        ''' Reduces interferer levels when EIRP exceeds Data. For example, iTransmitGain 40 with
        ''' iPSD -45 gives -5, which is above the default -10. diff is 5, so iPSD becomes -50 and
        ''' iPower also drops by 5. EIRP equal to Data is left alone because the test is strictly
        ''' greater.
        ''' </summary>
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            ' HasValue is checked below, so a sum that evaluates to Nothing leaves the result
            ' unchanged.
            Dim newEIRP As Single? = Nothing
            If blnDensity Then
                newEIRP = obj.Result.iTransmitGain + obj.Result.iPSD
            Else
                newEIRP = obj.Result.iTransmitGain + obj.Result.iPower
            End If
            If newEIRP.HasValue AndAlso newEIRP.Value > Data Then
                Dim diff As Single = newEIRP.Value - Data
                ' PSD and power are lowered by the same dB amount, so their difference is kept
                ' whichever of the two was compared.
                obj.Result.iPSD -= diff
                obj.Result.iPower -= diff

                'check emiss against filed limits -> throw alert messages
                If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                End If
                If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                End If
            End If
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        ''' <summary>
        ''' Adds a Downlink-equals direction scope. Constraint.Applies merges it with the
        ''' constraint's own scope, so this condition is only judged to apply to downlink data.
        ''' </summary>
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Downlink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        ''' <summary>
        ''' 0 is marked as the highest priority; two uplink conditions below return 1.
        ''' </summary>
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0 'Highest priority
        End Function
        ''' <summary>
        ''' Downlink only, consistent with ApplyDown being the one non-empty Apply method.
        ''' </summary>
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink
        End Function
    End Class
    ''' <summary>
    ''' The same EIRP cap as the class above, but performed in ApplyBi on a ResultBI. ApplyDown is
    ''' empty and the condition type is BiDirectional. Its Scope list is empty, so it adds no
    ''' direction restriction to the constraint.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkInterfererMaxEIRPTowardGSO
        Implements iCondition

        Public Data As Single = -10
        Public blnDensity As Boolean = True
        'Interferer Max EIRP Toward GSO Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer Max EIRP / EIRP Density Toward GSO Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkInterfererMaxEIRPTowardGSO(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Downlink Interferer Max EIRP Toward GSO Density Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Downlink Interferer Max EIRP Toward GSO Limit = " & Data.ToString & " dBW"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown

        End Sub
        ''' <summary>
        ''' Uses the same arithmetic as the downlink EIRP cap. In power mode, iTransmitGain 30 with
        ''' iPower -35 gives -5, above the default -10. Both iPSD and iPower fall by 5, and warnings
        ''' follow if the interferer's filed minimums are now exceeded.
        ''' </summary>
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi
            Dim newEIRP As Single? = Nothing
            If blnDensity Then
                newEIRP = obj.Result.iTransmitGain + obj.Result.iPSD
            Else
                newEIRP = obj.Result.iTransmitGain + obj.Result.iPower
            End If
            If newEIRP.HasValue AndAlso newEIRP.Value > Data Then
                Dim diff As Single = newEIRP.Value - Data
                obj.Result.iPSD -= diff
                obj.Result.iPower -= diff

                'check emiss against filed limits -> throw alert messages
                If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                End If
                If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                End If
            End If
        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        ''' <summary>
        ''' Returns an empty list, so Constraint.Applies adds nothing from this condition and only
        ''' the constraint's own scope filters data.
        ''' </summary>
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Return New List(Of Scope.iScope)
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0  'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.BiDirectional
        End Function
    End Class
    ''' <summary>
    ''' Caps interferer PSD or power directly, without adding antenna gain. The same logic runs in
    ''' ApplyDown and ApplyBi, so its condition type sets both the Downlink and BiDirectional flags.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkInterfererMaxPower
        Implements iCondition

        ''' <summary>
        ''' The cap, in dBW/Hz for PSD or dBW for power depending on blnDensity.
        ''' </summary>
        Public Data As Single = -40
        Public blnDensity As Boolean = True
        'Interferer Max Power / PSD Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer Max Power / PSD Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkInterfererMaxPower(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Downlink Interferer Max PSD Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Downlink Interferer Max Power Limit = " & Data.ToString & " dBW"
            End If
        End Function
        ''' <summary>
        ''' Compares the chosen level with Data. For example, iPSD -35 against -40 gives diff 5, so
        ''' iPSD becomes -40 and iPower drops by 5 as well. Levels at or below Data are not changed.
        ''' </summary>
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            Dim newPower As Single? = Nothing
            If blnDensity Then
                newPower = obj.Result.iPSD
            Else
                newPower = obj.Result.iPower
            End If
            If newPower.HasValue AndAlso newPower.Value > Data Then
                Dim diff As Single = newPower.Value - Data
                obj.Result.iPSD -= diff
                obj.Result.iPower -= diff

                'check emiss against filed limits -> throw alert messages
                If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                End If
                If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Identical logic to ApplyDown, applied to the interferer fields of a ResultBI.
        ''' </summary>
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi
            Dim newPower As Single? = Nothing
            If blnDensity Then
                newPower = obj.Result.iPSD
            Else
                newPower = obj.Result.iPower
            End If
            If newPower.HasValue AndAlso newPower.Value > Data Then
                Dim diff As Single = newPower.Value - Data
                obj.Result.iPSD -= diff
                obj.Result.iPower -= diff

                'check emiss against filed limits -> throw alert messages
                If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                End If
                If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                End If
            End If
        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            ' The direction scope is Downlink even though the bidirectional path is also
            ' implemented, so Constraint.Applies still filters by downlink direction.
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Downlink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0  'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            ' Flags combine to 5 (1 Or 4), announcing both ApplyDown and ApplyBi as working
            ' methods.
            Return enumConditionType.Downlink Or enumConditionType.BiDirectional
        End Function
    End Class
    ''' <summary>
    ''' Caps the power flux density the interferer produces at the end of its path over a reference
    ''' bandwidth. Only ApplyDown is implemented.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkInterfererMaxPFD
        Implements iCondition

        ''' <summary>
        ''' The PFD cap in dBW/m² over ReferenceBW; default -140.
        ''' </summary>
        Public Data As Single = -140
        ''' <summary>
        ''' Reference bandwidth in kHz. ApplyDown multiplies it by 1000 to get Hz, and
        ''' ReferenceBWToString switches to MHz at 1000. The default 1000 therefore means 1 MHz.
        ''' </summary>
        Public ReferenceBW As Single = 1000
        'Interferer Max PFD Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer Max PFD Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal objPFD As Single, ByVal objRefBW As Single)
            Data = objPFD
            ReferenceBW = objRefBW
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkInterfererMaxPFD(Data, ReferenceBW)
        End Function
        Public Overrides Function ToString() As String
            ' The bandwidth text from ReferenceBWToString follows the unit directly after the
            ' period.
            Return "Downlink Interferer Max PFD Limit = " & Data.ToString & " dBW/m²." & ReferenceBWToString()
        End Function
        ''' <summary>
        ''' Estimates PFD as gain plus PSD, minus spreading loss over iPathLength, plus 10·log10 of
        ''' the bandwidth in Hz. For example, gain 50, PSD -60, path 36000 and bandwidth 1000 kHz
        ''' give 50 - 60 - 162.1 + 60 = -112.1. That exceeds -140 by 27.9, so iPSD becomes -87.9 and
        ''' iPower drops by 27.9.
        ''' </summary>
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            Dim newPFD As Single? = Nothing
            ' Math.Log10 returns Double, so the bandwidth term is converted with CSng before it
            ' joins the Single arithmetic. ReferenceBW 1000 gives 10·log10(1,000,000) = 60 dB.
            newPFD = obj.Result.iTransmitGain + obj.Result.iPSD - SpreadingLoss(obj.Result.iPathLength) + CSng(10 * Math.Log10(ReferenceBW * 1000))
            If newPFD.HasValue AndAlso newPFD.Value > Data Then
                Dim diff As Single = newPFD.Value - Data
                obj.Result.iPSD -= diff
                obj.Result.iPower -= diff

                'check emiss against filed limits -> throw alert messages
                If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                End If
                If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                End If
            End If
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Downlink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0 'Highest priority
        End Function
        Private Function ReferenceBWToString() As String
            ' Values below 1000 are printed as kHz exactly as stored. Larger values are divided by
            ' 1000 and rounded to two decimals, so 500 prints "500 kHz" and 2500 prints "2.5 MHz".
            If ReferenceBW < 1000 Then
                Return CStr(ReferenceBW) & " kHz"
            Else
                Return System.Math.Round(ReferenceBW / 1000, 2).ToString & " MHz"
            End If
        End Function
        ''' <summary>
        ''' Spreading loss 10·log10(4πd²), with the distance multiplied by 1000 so the input is read
        ''' as km and converted to metres. For example, 36000 gives 4π·(3.6e7)² ≈ 1.63e16, or about
        ''' 162.1 dB. The Double result is narrowed to Single on return.
        ''' </summary>
        Private Function SpreadingLoss(ByVal distance As Single) As Single
            'Returns spreading loss in dB
            Return 10 * Math.Log10(4 * Math.PI * (distance * 1000) ^ 2)
        End Function
    End Class
    ''' <summary>
    ''' Clamps the victim earth station's receive gain to an off-axis mask during ApplyDown. The
    ''' mask is either a fixed value or Data minus 25·log10 of the off-axis angle.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkVictimESOffAxisLimit
        Implements iCondition

        ''' <summary>
        ''' Mask level in dBi. With blnFixed False the default gives 29 - 25·log10(phi).
        ''' </summary>
        Public Data As Single = 29
        ''' <summary>
        ''' True uses Data as a flat ceiling; False makes the ceiling fall with the log of the
        ''' angle.
        ''' </summary>
        Public blnFixed As Boolean = False
        'Victim E/S Off-Axis Gain Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Victim E/S Off-Axis Gain Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnFixed As Boolean)
            Data = obj
            blnFixed = _blnFixed
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkVictimESOffAxisLimit(Data, blnFixed)
        End Function
        Public Overrides Function ToString() As String
            If blnFixed Then
                Return "Downlink Victim E/S Off-Axis Limit = " & Data.ToString & " dBi"
            Else
                Return "Downlink Victim E/S Off-Axis Limit = " & Data.ToString & "- 25log(phi) dBi"
            End If
        End Function
        ''' <summary>
        ''' The guard on ESOffAxisAngle &gt; 0 keeps Math.Log10 away from zero and negative angles,
        ''' and no clamp happens at all for those angles. With angle 2 the mask is 29 - 25·0.301 ≈
        ''' 21.5, so an iReceiveGain of 30 becomes 21.5 and one of 20 stays. Below angle 1 the log
        ''' is negative, so the mask rises above Data (angle 0.5 gives 36.5).
        ''' </summary>
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            'For now use symmetric masks for ES patterns (i.e. off-axis symmetric around on axis gain

            If obj.Result.ESOffAxisAngle > 0 Then
                Dim new_val As Single? = Nothing
                If blnFixed Then
                    new_val = Data
                Else
                    new_val = Data - 25 * Math.Log10(obj.Result.ESOffAxisAngle)
                End If
                If new_val IsNot Nothing Then
                    ' Lowers the gain only; a gain already under the mask is never raised.
                    If new_val < obj.Result.iReceiveGain Then obj.Result.iReceiveGain = new_val
                End If
            End If
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Downlink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0 'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink
        End Function
    End Class
    ''' <summary>
    ''' Raises the victim's PSD and power until the victim EIRP (vTransmitGain plus vPSD or vPower)
    ''' reaches Data. The victim's filed maximums are checked afterwards.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkVictimMinEIRP
        Implements iCondition

        Public Data As Single = -10
        Public blnDensity As Boolean = True
        'Victim Min EIRP Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Victim Min EIRP / EIRP Density Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkVictimMinEIRP(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Downlink Victim Min EIRP Density Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Downlink Victim Min EIRP Limit = " & Data.ToString & " dBW"
            End If
        End Function
        ''' <summary>
        ''' For example, vTransmitGain 40 with vPSD -55 gives -15, below the default -10. diff is 5,
        ''' so vPSD becomes -50 and vPower rises by 5. EIRP equal to Data is left as it is because
        ''' the test is strictly less.
        ''' </summary>
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            Dim newEIRP As Single? = Nothing
            If blnDensity Then
                newEIRP = obj.Result.vTransmitGain + obj.Result.vPSD
            Else
                newEIRP = obj.Result.vTransmitGain + obj.Result.vPower
            End If
            If newEIRP.HasValue AndAlso newEIRP.Value < Data Then
                Dim diff As Single = Data - newEIRP.Value
                ' Both victim levels move up by the same dB so their relation is kept, mirroring
                ' the interferer caps that move them down.
                obj.Result.vPSD += diff
                obj.Result.vPower += diff

                'check emiss against filed limits -> throw alert messages
                If obj.vEmiss.MaxPSD IsNot Nothing AndAlso obj.vEmiss.MaxPSD.Value < obj.Result.vPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes PSD to be incresed above filed maximum value."))
                End If
                If obj.vEmiss.MaxPower IsNot Nothing AndAlso obj.vEmiss.MaxPower.Value < obj.Result.vPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes Power to be increased above filed maximum value."))
                End If
            End If
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Downlink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0 'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink
        End Function
    End Class
    ''' <summary>
    ''' Victim-side floor on PSD or power with no gain term. Levels are raised by the shortfall in
    ''' ApplyDown only.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkVictimMinPower
        Implements iCondition

        Public Data As Single = -40
        Public blnDensity As Boolean = True
        'Victim Min Power / PSD Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Victim Min Power / PSD Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkVictimMinPower(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Downlink Victim Min PSD Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Downlink Victim Min Power Limit = " & Data.ToString & " dBW"
            End If
        End Function
        ''' <summary>
        ''' For example, with blnDensity set, vPSD -45 against the default -40 gives diff 5, so vPSD
        ''' becomes -40 and vPower rises by 5.
        ''' </summary>
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            Dim newPower As Single? = Nothing
            If blnDensity Then
                newPower = obj.Result.vPSD
            Else
                newPower = obj.Result.vPower
            End If
            If newPower.HasValue AndAlso newPower.Value < Data Then
                Dim diff As Single = Data - newPower.Value
                obj.Result.vPSD += diff
                obj.Result.vPower += diff

                'check emiss against filed limits -> throw alert messages
                If obj.vEmiss.MaxPSD IsNot Nothing AndAlso obj.vEmiss.MaxPSD.Value < obj.Result.vPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes PSD to be increased above filed maximum value."))
                End If
                If obj.vEmiss.MaxPower IsNot Nothing AndAlso obj.vEmiss.MaxPower.Value < obj.Result.vPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes Power to be increased above filed maximum value."))
                End If
            End If
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Downlink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0  'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink
        End Function
    End Class
    ''' <summary>
    ''' Victim-side PFD floor: same formula as the interferer PFD cap, but using the victim's gain,
    ''' PSD and vPathLength, and raising levels instead of lowering them.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDownlinkVictimMinPFD
        Implements iCondition

        ''' <summary>
        ''' Minimum PFD in dBW/m² over ReferenceBW (kHz, default 1000 meaning 1 MHz).
        ''' </summary>
        Public Data As Single = -140
        Public ReferenceBW As Single = 1000
        'Victim Min PFD Limit (Downlink)
        Public Property Category As String = "Downlink Constraints" Implements iCondition.Category
        Public Property Name As String = "Victim Min PFD Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal objPFD As Single, ByVal objRefBW As Single)
            Data = objPFD
            ReferenceBW = objRefBW
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDownlinkVictimMinPFD(Data, ReferenceBW)
        End Function
        Public Overrides Function ToString() As String
            Return "Downlink Victim Min PFD Limit = " & Data.ToString & " dBW/m²." & ReferenceBWToString()
        End Function
        ''' <summary>
        ''' For example, vTransmitGain 50, vPSD -100, vPathLength 36000 and 1000 kHz give 50 - 100 -
        ''' 162.1 + 60 = -152.1. That is 12.1 below -140, so vPSD becomes -87.9 and vPower rises by
        ''' 12.1, followed by the filed-maximum checks.
        ''' </summary>
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            Dim newPFD As Single? = Nothing
            newPFD = obj.Result.vTransmitGain + obj.Result.vPSD - SpreadingLoss(obj.Result.vPathLength) + CSng(10 * Math.Log10(ReferenceBW * 1000))

            If newPFD.HasValue AndAlso newPFD.Value < Data Then
                Dim diff As Single = Data - newPFD.Value
                obj.Result.vPSD += diff
                obj.Result.vPower += diff

                'check emiss against filed limits -> throw alert messages
                If obj.vEmiss.MaxPSD IsNot Nothing AndAlso obj.vEmiss.MaxPSD.Value < obj.Result.vPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes PSD to be increased above filed maximum value."))
                End If
                If obj.vEmiss.MaxPower IsNot Nothing AndAlso obj.vEmiss.MaxPower.Value < obj.Result.vPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes Power to be increased above filed maximum value."))
                End If
            End If
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp

        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Downlink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0 'Highest priority
        End Function
        ''' <summary>
        ''' Same kHz/MHz formatting as the interferer PFD class: below 1000 prints kHz, otherwise
        ''' MHz rounded to two decimals.
        ''' </summary>
        Private Function ReferenceBWToString() As String
            If ReferenceBW < 1000 Then
                Return CStr(ReferenceBW) & " kHz"
            Else
                Return System.Math.Round(ReferenceBW / 1000, 2).ToString & " MHz"
            End If
        End Function
        ''' <summary>
        ''' Same spreading-loss formula as the interferer PFD class, with the distance read in km
        ''' and converted to metres.
        ''' </summary>
        Private Function SpreadingLoss(ByVal distance As Single) As Single
            'Returns spreading loss in dB
            Return 10 * Math.Log10(4 * Math.PI * (distance * 1000) ^ 2)
        End Function
    End Class

    ''' <summary>
    ''' Uplink version of the interferer EIRP cap, working only in ApplyUp on a ResultUplink. It
    ''' returns priority 1, where most conditions return 0.
    ''' </summary>
    <Serializable>
    Public Class ConstraintUplinkInterfererMaxOffAxisEIRP
        Implements iCondition

        ''' <summary>
        ''' The cap in dBW/Hz or dBW, selected by blnDensity, as ToString reports.
        ''' </summary>
        Public Data As Single = -10
        Public blnDensity As Boolean = True
        'Interferer Max Off-Axis EIRP Limit (Uplink)
        Public Property Category As String = "Uplink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer Max Off-Axis EIRP / EIRP Density Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintUplinkInterfererMaxOffAxisEIRP(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Uplink Interferer Max Off-Axis EIRP Density Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Uplink Interferer Max Off-Axis EIRP Limit = " & Data.ToString & " dBW"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown

        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        ''' <summary>
        ''' For example, iTransmitGain 35 with iPSD -40 gives -5, above -10. Both iPSD and iPower
        ''' are lowered by 5, and warnings are added if the interferer's filed minimums are crossed.
        ''' </summary>
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            Dim newEIRP As Single? = Nothing

            If blnDensity Then
                newEIRP = obj.Result.iTransmitGain + obj.Result.iPSD
            Else
                newEIRP = obj.Result.iTransmitGain + obj.Result.iPower
            End If

            If newEIRP.HasValue AndAlso newEIRP.Value > Data Then
                Dim diff As Single = newEIRP.Value - Data
                obj.Result.iPSD -= diff
                obj.Result.iPower -= diff

                'check emiss against filed limits -> throw alert messages
                If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                End If
                If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                End If
            End If
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            ' An Uplink-equals direction scope, so Constraint.Applies limits this condition to
            ' uplink data.
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Uplink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            ' One of two conditions here returning 1 rather than 0; the other is the Plus X
            ' variant below.
            Return 1
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Uplink
        End Function
    End Class
    ''' <summary>
    ''' Uplink interferer cap on PSD or power directly, without a gain term. Only ApplyUp does work.
    ''' </summary>
    <Serializable>
    Public Class ConstraintUplinkInterfererMaxPower
        Implements iCondition

        Public Data As Single = -40
        Public blnDensity As Boolean = True
        'Interferer Max Power / PSD Limit (Uplink)
        Public Property Category As String = "Uplink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer Max Power / PSD Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintUplinkInterfererMaxPower(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Uplink Interferer Max PSD Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Uplink Interferer Max Power Limit = " & Data.ToString & " dBW"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown

        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        ''' <summary>
        ''' For example, iPower -30 against a cap of -40 in power mode gives diff 10, lowering both
        ''' iPower and iPSD by 10. Values at or below the cap are left alone.
        ''' </summary>
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            Dim newPower As Single? = Nothing
            If blnDensity Then
                newPower = obj.Result.iPSD
            Else
                newPower = obj.Result.iPower
            End If
            If newPower.HasValue AndAlso newPower.Value > Data Then
                Dim diff As Single = newPower.Value - Data
                obj.Result.iPSD -= diff
                obj.Result.iPower -= diff

                'check emiss against filed limits -> throw alert messages
                If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                End If
                If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                End If
            End If
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Uplink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0  'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Uplink
        End Function
    End Class
    ''' <summary>
    ''' Clamps the interferer earth station's transmit gain to an off-axis mask during ApplyUp. It
    ''' uses the same mask forms as the downlink victim version, but applies them to iTransmitGain.
    ''' </summary>
    <Serializable>
    Public Class ConstraintUplinkInterfererESOffAxisLimit
        Implements iCondition

        Public Data As Single = 29
        Public blnFixed As Boolean = False
        'Interferer E/S Off-Axis Gain Limit (Uplink)
        Public Property Category As String = "Uplink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer E/S Off-Axis Gain Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnFixed As Boolean)
            Data = obj
            blnFixed = _blnFixed
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintUplinkInterfererESOffAxisLimit(Data, blnFixed)
        End Function
        Public Overrides Function ToString() As String
            If blnFixed Then
                Return "Uplink Interferer E/S Off-Axis Limit = " & Data.ToString & " dBi"
            Else
                Return "Uplink Interferer E/S Off-Axis Limit = " & Data.ToString & "- 25log(phi) dBi"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown

        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        ''' <summary>
        ''' Skips angles of 0 or less, so Log10 never sees them. For example, angle 10 with blnFixed
        ''' False gives 29 - 25 = 4, so an iTransmitGain of 12 becomes 4. A gain already below 4 is
        ''' not raised.
        ''' </summary>
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            If obj.Result.ESOffAxisAngle > 0 Then
                Dim new_val As Single? = Nothing
                If blnFixed Then
                    new_val = Data
                Else
                    new_val = Data - 25 * Math.Log10(obj.Result.ESOffAxisAngle)
                End If
                If new_val IsNot Nothing Then
                    If new_val < obj.Result.iTransmitGain Then obj.Result.iTransmitGain = new_val
                End If
            End If
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Uplink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            ' Returns 0 like the downlink mask condition, although it carries no priority comment.
            Return 0
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Uplink
        End Function
    End Class
    ''' <summary>
    ''' Uplink EIRP cap that adds the gap between the victim beam's maximum gain and the
    ''' interferer's iReceiveGain before comparing with Data. It needs the victim earth station's
    ''' beam gain, reached through two Parent links, and warns instead when that chain is
    ''' incomplete.
    ''' </summary>
    <Serializable>
    Public Class ConstraintUplinkInterfererMaxOffAxisEIRPPlusX
        Implements iCondition

        Public Data As Single = -10
        Public blnDensity As Boolean = True
        'Interferer Max Off-Axis EIRP + X Limit (Uplink)
        Public Property Category As String = "Uplink Constraints" Implements iCondition.Category
        Public Property Name As String = "Interferer Max Off-Axis EIRP / EIRP Density Plus X Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintUplinkInterfererMaxOffAxisEIRPPlusX(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Uplink Interferer Max EIRP Density + X Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Uplink Interferer Max EIRP + X Limit = " & Data.ToString & " dBW"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown

        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi

        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            ' Every link tested here must be present, including a non-Nothing Gain two levels
            ' above vES. Otherwise the Else branch adds a warning and the result stays unchanged.
            If obj.vEmiss IsNot Nothing AndAlso obj.vEmiss.Parent IsNot Nothing AndAlso obj.vEmiss.Parent.Parent IsNot Nothing AndAlso obj.vES IsNot Nothing AndAlso obj.vES.Parent IsNot Nothing AndAlso obj.vES.Parent.Parent IsNot Nothing AndAlso obj.vES.Parent.Parent.Gain IsNot Nothing Then
                Dim newEIRP As Single? = Nothing
                ' Gain was tested for Nothing above, so its value is read here into a plain
                ' Single.
                Dim vMaxGain As Single = obj.vES.Parent.Parent.Gain
                If blnDensity Then
                    ' For example, gain 30, PSD -45, vMaxGain 50 and iReceiveGain 35 give 30 - 45
                    ' + 15 = 0. That exceeds -10 by 10, so iPSD and iPower both fall by 10. An
                    ' iReceiveGain equal to vMaxGain adds nothing and the test reduces to the
                    ' plain EIRP cap.
                    newEIRP = obj.Result.iTransmitGain + obj.Result.iPSD + (vMaxGain - obj.Result.iReceiveGain)
                Else
                    newEIRP = obj.Result.iTransmitGain + obj.Result.iPower + (vMaxGain - obj.Result.iReceiveGain)
                End If
                If newEIRP.HasValue AndAlso newEIRP.Value > Data Then
                    Dim diff As Single = newEIRP.Value - Data
                    obj.Result.iPSD -= diff
                    obj.Result.iPower -= diff

                    'check emiss against filed limits -> throw alert messages
                    If obj.iEmiss.MinPSD IsNot Nothing AndAlso obj.iEmiss.MinPSD.Value > obj.Result.iPSD Then
                        objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes PSD to be reduced below filed minimum value."))
                    End If
                    If obj.iEmiss.MinPower IsNot Nothing AndAlso obj.iEmiss.MinPower.Value > obj.Result.iPower Then
                        objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.iEmiss, "Constraint '" & objSource.Name & "' causes Power to be reduced below filed minimum value."))
                    End If
                End If
            Else
                ' Reached when any object in either Parent chain, or the victim gain, is Nothing.
                ' The constraint is reported as unchecked, not as failed.
                objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' could not be checked since the associated victim beam had no maximum gain."))
            End If
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Uplink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            ' Priority 1, the same as ConstraintUplinkInterfererMaxOffAxisEIRP.
            Return 1
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Uplink
        End Function
    End Class
    ''' <summary>
    ''' Raises the victim EIRP to at least Data. The same body runs in ApplyUp and ApplyBi, so the
    ''' condition type combines the Uplink and BiDirectional flags (value 6).
    ''' </summary>
    <Serializable>
    Public Class ConstraintUplinkVictimMinEIRP
        Implements iCondition

        Public Data As Single = -10
        Public blnDensity As Boolean = True
        'Victim Min EIRP Limit (Uplink)
        Public Property Category As String = "Uplink Constraints" Implements iCondition.Category
        Public Property Name As String = "Victim Min EIRP / EIRP Density Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintUplinkVictimMinEIRP(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Uplink Victim Min EIRP Density Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Uplink Victim Min EIRP Limit = " & Data.ToString & " dBW"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown

        End Sub
        ''' <summary>
        ''' Bidirectional case: vTransmitGain 30 with vPSD -50 gives -20, so both vPSD and vPower
        ''' rise by 10 to reach -10. Warnings follow if the victim's filed maximums are now
        ''' exceeded.
        ''' </summary>
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi
            Dim newEIRP As Single? = Nothing
            If blnDensity Then
                newEIRP = obj.Result.vTransmitGain + obj.Result.vPSD
            Else
                newEIRP = obj.Result.vTransmitGain + obj.Result.vPower
            End If
            If newEIRP.HasValue AndAlso newEIRP.Value < Data Then
                Dim diff As Single = Data - newEIRP.Value
                obj.Result.vPSD += diff
                obj.Result.vPower += diff

                'check emiss against filed limits -> throw alert messages
                If obj.vEmiss.MaxPSD IsNot Nothing AndAlso obj.vEmiss.MaxPSD.Value < obj.Result.vPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes PSD to be incresed above filed maximum value."))
                End If
                If obj.vEmiss.MaxPower IsNot Nothing AndAlso obj.vEmiss.MaxPower.Value < obj.Result.vPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes Power to be increased above filed maximum value."))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same logic on a ResultUplink. EIRP already at or above Data leaves the result unchanged.
        ''' </summary>
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            Dim newEIRP As Single? = Nothing
            If blnDensity Then
                newEIRP = obj.Result.vTransmitGain + obj.Result.vPSD
            Else
                newEIRP = obj.Result.vTransmitGain + obj.Result.vPower
            End If
            If newEIRP.HasValue AndAlso newEIRP.Value < Data Then
                Dim diff As Single = Data - newEIRP.Value
                obj.Result.vPSD += diff
                obj.Result.vPower += diff

                'check emiss against filed limits -> throw alert messages
                If obj.vEmiss.MaxPSD IsNot Nothing AndAlso obj.vEmiss.MaxPSD.Value < obj.Result.vPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes PSD to be incresed above filed maximum value."))
                End If
                If obj.vEmiss.MaxPower IsNot Nothing AndAlso obj.vEmiss.MaxPower.Value < obj.Result.vPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes Power to be increased above filed maximum value."))
                End If
            End If
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            ' The direction scope is Uplink even though ApplyBi is also implemented, so
            ' Constraint.Applies filters bidirectional use by this direction too.
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Uplink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0 'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Uplink Or enumConditionType.BiDirectional
        End Function
    End Class
    ''' <summary>
    ''' Uplink and bidirectional floor on victim PSD or power, with no gain term; the same body
    ''' appears in ApplyBi and ApplyUp.
    ''' </summary>
    <Serializable>
    Public Class ConstraintUplinkVictimMinPower
        Implements iCondition

        Public Data As Single = -40
        Public blnDensity As Boolean = True
        'Victim Min Power / PSD Limit (Uplink)
        Public Property Category As String = "Uplink Constraints" Implements iCondition.Category
        Public Property Name As String = "Victim Min Power / PSD Limit" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnDensity As Boolean)
            Data = obj
            blnDensity = _blnDensity
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintUplinkVictimMinPower(Data, blnDensity)
        End Function
        Public Overrides Function ToString() As String
            If blnDensity Then
                Return "Uplink Victim Min PSD Limit = " & Data.ToString & " dBW/Hz"
            Else
                Return "Uplink Victim Min Power Limit = " & Data.ToString & " dBW"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown

        End Sub
        ''' <summary>
        ''' For example, vPower -50 against a floor of -40 in power mode gives diff 10. vPower
        ''' becomes -40 and vPSD rises by 10.
        ''' </summary>
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi
            Dim newPower As Single? = Nothing
            If blnDensity Then
                newPower = obj.Result.vPSD
            Else
                newPower = obj.Result.vPower
            End If
            If newPower.HasValue AndAlso newPower.Value < Data Then
                Dim diff As Single = Data - newPower.Value
                obj.Result.vPSD += diff
                obj.Result.vPower += diff

                'check emiss against filed limits -> throw alert messages
                If obj.vEmiss.MaxPSD IsNot Nothing AndAlso obj.vEmiss.MaxPSD.Value < obj.Result.vPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes PSD to be increased above filed maximum value."))
                End If
                If obj.vEmiss.MaxPower IsNot Nothing AndAlso obj.vEmiss.MaxPower.Value < obj.Result.vPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes Power to be increased above filed maximum value."))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same floor as ApplyBi applied to a ResultUplink; values at or above Data are not
        ''' touched.
        ''' </summary>
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            Dim newPower As Single? = Nothing
            If blnDensity Then
                newPower = obj.Result.vPSD
            Else
                newPower = obj.Result.vPower
            End If
            If newPower.HasValue AndAlso newPower.Value < Data Then
                Dim diff As Single = Data - newPower.Value
                obj.Result.vPSD += diff
                obj.Result.vPower += diff

                'check emiss against filed limits -> throw alert messages
                If obj.vEmiss.MaxPSD IsNot Nothing AndAlso obj.vEmiss.MaxPSD.Value < obj.Result.vPSD Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes PSD to be increased above filed maximum value."))
                End If
                If obj.vEmiss.MaxPower IsNot Nothing AndAlso obj.vEmiss.MaxPower.Value < obj.Result.vPower Then
                    objMessages.Warnings.Add(New InterfaceDataEventArgs(obj.vEmiss, "Constraint '" & objSource.Name & "' causes Power to be increased above filed maximum value."))
                End If
            End If
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Dim objScopes As New List(Of Scope.iScope)
            objScopes.Add(New Scope.ScopeDirection(FilingData.BeamData.typEmissionDirection.Uplink, SQL.Search.SQLCriteria.typCompOperator.equals))
            Return objScopes
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0  'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Uplink Or enumConditionType.BiDirectional
        End Function
    End Class

    ''' <summary>
    ''' Writes a fixed cap value into the result's RequiredCICap for every direction, with no
    ''' comparison and no warnings. The condition type sets all three flags (value 7) and Scope adds
    ''' no restriction.
    ''' </summary>
    <Serializable>
    Public Class ConstraintRequiredCICap
        Implements iCondition

        ''' <summary>
        ''' Cap in dB, as ToString reports; default 22.
        ''' </summary>
        Public Data As Single = 22
        'Required C/I Cap
        Public Property Category As String = "General Constraints" Implements iCondition.Category
        Public Property Name As String = "Required C/I Upperbound Cap" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single)
            Data = obj
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintRequiredCICap(Data)
        End Function
        Public Overrides Function ToString() As String
            Return "Required C/I Cap = " & Data.ToString & " dB"
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            ' Overwrites any earlier value, so if several such conditions run on one result, the
            ' one applied last decides.
            obj.Result.RequiredCICap = Data
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi
            obj.Result.RequiredCICap = Data
        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            obj.Result.RequiredCICap = Data
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Return New List(Of Scope.iScope)
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0  'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink Or enumConditionType.Uplink Or enumConditionType.BiDirectional
        End Function
    End Class
    ''' <summary>
    ''' Sets the required C/I as C/N minus a margin, but only when both the interferer and the
    ''' victim emissions are digital carriers. The margin is read in dB, or as a percentage when
    ''' blnThermalNoise is set.
    ''' </summary>
    <Serializable>
    Public Class ConstraintDigitalRequiredCI
        Implements iCondition

        ''' <summary>
        ''' The margin: subtracted from CoverN as dB, or converted from a percentage to dB when
        ''' blnThermalNoise is True.
        ''' </summary>
        Public Data As Single = -12.2
        Public blnThermalNoise As Boolean = False
        'Digital Required C/I
        Public Property Category As String = "General Constraints" Implements iCondition.Category
        Public Property Name As String = "Digital Required C/I" Implements iCondition.Name
        Public Sub New()

        End Sub
        Public Sub New(ByVal obj As Single, ByVal _blnThermalNoise As Boolean)
            Data = obj
            blnThermalNoise = _blnThermalNoise
        End Sub
        Public Function Clone() As iCondition Implements iCondition.Clone
            Return New ConstraintDigitalRequiredCI(Data, blnThermalNoise)
        End Function
        Public Overrides Function ToString() As String
            If blnThermalNoise Then
                Return "Digital Required C/I = C/N - " & Data.ToString & " %"
            Else
                Return "Digital Required C/I = C/N - " & Data.ToString & " dB"
            End If
        End Function
        Public Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages) Implements iCondition.ApplyDown
            ' Both iEmiss and vEmiss must be Digital; otherwise RequiredCI keeps whatever value it
            ' already had.
            If obj.iEmiss.EmissionType = FilingData.EmissionData.typCarrier.Digital AndAlso obj.vEmiss.EmissionType = FilingData.EmissionData.typCarrier.Digital Then
                If blnThermalNoise Then
                    ' The percentage is turned into a ratio and then into dB. For example, Data 10
                    ' gives 10·log10(0.1) = -10, so RequiredCI = CoverN + 10.
                    obj.Result.RequiredCI = obj.Result.CoverN - 10 * Math.Log10(Data / 100)
                Else
                    ' dB margin: CoverN 15 with the default -12.2 gives RequiredCI 27.2.
                    obj.Result.RequiredCI = obj.Result.CoverN - Data
                End If
            End If
        End Sub
        Public Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages) Implements iCondition.ApplyBi
            ' Same digital-only rule and formulas as ApplyDown, applied to a ResultBI.
            If obj.iEmiss.EmissionType = FilingData.EmissionData.typCarrier.Digital AndAlso obj.vEmiss.EmissionType = FilingData.EmissionData.typCarrier.Digital Then
                If blnThermalNoise Then
                    obj.Result.RequiredCI = obj.Result.CoverN - 10 * Math.Log10(Data / 100)
                Else
                    obj.Result.RequiredCI = obj.Result.CoverN - Data
                End If
            End If
        End Sub
        Public Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages) Implements iCondition.ApplyUp
            ' Same digital-only rule and formulas as ApplyDown, applied to a ResultUplink.
            If obj.iEmiss.EmissionType = FilingData.EmissionData.typCarrier.Digital AndAlso obj.vEmiss.EmissionType = FilingData.EmissionData.typCarrier.Digital Then
                If blnThermalNoise Then
                    obj.Result.RequiredCI = obj.Result.CoverN - 10 * Math.Log10(Data / 100)
                Else
                    obj.Result.RequiredCI = obj.Result.CoverN - Data
                End If
            End If
        End Sub
        Public Function Scope() As List(Of Scope.iScope) Implements iCondition.Scope
            Return New List(Of Scope.iScope)
        End Function
        Public Function Priority() As Byte Implements iCondition.Priority
            Return 0  'Highest priority
        End Function
        Public Function ConditionType() As enumConditionType Implements iCondition.ConditionType
            Return enumConditionType.Downlink Or enumConditionType.Uplink Or enumConditionType.BiDirectional
        End Function
    End Class

    ''' <summary>
    ''' Bit flags combined with Or to say which Apply methods do work. For example, Downlink Or
    ''' Uplink Or BiDirectional is 7, and Uplink Or BiDirectional is 6. Testing a capability means
    ''' masking the bit, not comparing for equality.
    ''' </summary>
    <Flags()> Public Enum enumConditionType
        None = 0
        Downlink = 1 'Capable of performing ApplyDown
        Uplink = 2 'Capable of performing ApplyUp
        BiDirectional = 4 'Capable of performing BiApply
    End Enum
    ''' <summary>
    ''' Contract shared by every condition: display text through Category and Name, a capability
    ''' mask, a priority, a Clone, extra scopes merged by Constraint.Applies, and three Apply
    ''' methods. An Apply method with no work has an empty body.
    ''' </summary>
    Public Interface iCondition
        Property Category As String
        Property Name As String
        Function ConditionType() As enumConditionType
        ''' <summary>
        ''' The conditions here return 0 or 1, with 0 marked as highest in their comments.
        ''' </summary>
        Function Priority() As Byte
        Function Clone() As iCondition
        ''' <summary>
        ''' Scopes the condition adds on top of the constraint's own. Direction-specific conditions
        ''' return one ScopeDirection, and general ones return an empty list.
        ''' </summary>
        Function Scope() As List(Of Scope.iScope)
        ''' <summary>
        ''' The implementations here change fields of obj.Result and add to objMessages.Warnings.
        ''' None of them reassigns obj or objMessages, so the ByRef passing carries no replaced
        ''' objects back to the caller.
        ''' </summary>
        Sub ApplyDown(ByVal objSource As Constraint, ByRef obj As ResultDownlink, ByRef objMessages As Messages)
        Sub ApplyUp(ByVal objSource As Constraint, ByRef obj As ResultUplink, ByRef objMessages As Messages)
        Sub ApplyBi(ByVal objSource As Constraint, ByRef obj As ResultBI, ByRef objMessages As Messages)
    End Interface
End Class
