' Defines six downlink power-flux-density limits, each a StandardFixed subclass that the
' coordination code queries through the same overridden members. CanApply decides from the victim
' and interferer groups whether the limit fits the pair, reaching notice-level data such as
' PlanID, Admin and OrbitalPosition through Parent.Parent, and sets strMessage to the reason when
' it does not. PFDLimitInsideReferenceBandwidth turns an angle into a limit value, stores it in
' the inherited PFD member and returns it. Five classes use the geocentric separation between the
' two notices, while Case 4 uses the angle of arrival at the earth station. Each constructor sets
' PFD_ReferenceBandwidth once, and Clone, RequireVictim and SortOrder report how a limit is
' copied, whether it needs a victim and where it ranks.
Namespace PFD_Downlink_Limits
''' <summary>
''' Piecewise limit over geocentric separation that is switched off: CanApply rejects every pair, so
''' the formula below is reached only by callers that skip CanApply.
''' </summary>
<Serializable()> Public Class Appendix30Annex1Case1c
    Inherits StandardFixed

    Sub New()
        Name = "Appendix 30 Annex 1 Coordination Trigger (Case 1c)"
        Description = "Coordination trigger under AP30#4.1.1A or AP30#4.1.1B, special case for the protection of analogue assignments brought in service before 17 October 1997. To be used until 1 January 2015."

        PFD_ReferenceBandwidth = 27000
    End Sub

    ''' <summary>
    ''' Ignores both groups and always returns False, always setting the same explanatory message.
    ''' </summary>
    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        strMessage = "This limit only applies prior to 1st Jan 2015"
        Return False
    End Function

    ''' <summary>
    ''' Victim, then interferer, must each reach a notice two Parent levels up, or a LimitException
    ''' names the missing side. The separation comes from the victim notice's
    ''' CalculateGeoCentricAngle against the interferer notice.
    ''' </summary>
    Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
        If vGroup IsNot Nothing AndAlso
            vGroup.Parent IsNot Nothing AndAlso
            vGroup.Parent.Parent IsNot Nothing Then
            If iGroup IsNot Nothing AndAlso
                    iGroup.Parent IsNot Nothing AndAlso
                    iGroup.Parent.Parent IsNot Nothing Then
                Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
                If dAlpha.HasValue Then
                    ' The floor and the log curve meet near the breakpoint: at 0.44 degrees, -138
                    ' + 25 × log10(0.44) ≈ -138 - 8.91 = -146.9, close to -147.
                    If dAlpha.Value < 0.44 Then
                        PFD = -147
                    ElseIf dAlpha.Value < 9 Then
                        PFD = -138 + 25 * Math.Log10(dAlpha.Value)
                    Else
                        Throw New LimitException("Geocentric orbital separation must be less than 9 degrees")
                    End If

                    Return PFD
                Else
                    Throw New LimitException("No geocentric angular separation could be calculated")
                End If
            Else
                Throw New LimitException("No Interferer data was found")
            End If
        Else
            Throw New LimitException("No Victim data was found")
        End If
    End Function

    Public Overrides Function RequireVictim() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Copies only Name, Description and blnEnabled; PFD_ReferenceBandwidth comes back from the
    ''' constructor of the new instance.
    ''' </summary>
    Public Overrides Function Clone() As interfaceLimit
        Return New Appendix30Annex1Case1c With {
            .Name = Name,
            .Description = Description,
            .blnEnabled = blnEnabled}
    End Function

    ''' <summary>
    ''' Fixed ranks 102 to 107 run consecutively through the classes in this file, Case 1c first and
    ''' Case 6b last.
    ''' </summary>
    Public Overrides Function SortOrder() As Integer
        Return 102
    End Function
End Class

''' <summary>
''' Applies when an AP30 interferer meets an AP30_A_R2 victim; the limit grows with geocentric
''' separation through four curves to a flat cap.
''' </summary>
<Serializable()> Public Class Appendix30Annex1Case3a
    Inherits StandardFixed

    Sub New()
        Name = "Appendix 30 Annex 1 Coordination Trigger (Case 3a)"
        Description = "Coordination trigger under AP30#4.1.1C"

        PFD_ReferenceBandwidth = 27000
    End Sub

    ''' <summary>
    ''' Checks the interferer first, so a call with both groups missing reports only the interferer
    ''' message. strMessage is cleared only on success.
    ''' </summary>
    Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
        If iGroup IsNot Nothing AndAlso
               iGroup.Parent IsNot Nothing AndAlso
               iGroup.Parent.Parent IsNot Nothing Then
            If vGroup IsNot Nothing AndAlso
                   vGroup.Parent IsNot Nothing AndAlso
                   vGroup.Parent.Parent IsNot Nothing Then
                ' The interferer's plan is tested before the victim's, so the message names
                ' whichever side fails first.
                If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
                    If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Victim needs to be an Appendix 30 Region 2 plan or mod notice"
                    End If
                Else
                    strMessage = "Inteferer needs to be an Appendix 30 Region 1 or 3 plan or list notice"
                End If
            Else
                strMessage = "Victim data required"
            End If
        Else
            strMessage = "Interferer data required"
        End If

        Return False
    End Function

	''' <summary>
	''' Same null handling and angle source as Case 1c, but every separation yields a value: large
	''' separations hit the cap rather than throwing.
	''' </summary>
	Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
		If vGroup IsNot Nothing AndAlso
			vGroup.Parent IsNot Nothing AndAlso
			vGroup.Parent.Parent IsNot Nothing Then
			If iGroup IsNot Nothing AndAlso
					iGroup.Parent IsNot Nothing AndAlso
					iGroup.Parent.Parent IsNot Nothing Then
				Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
				If dAlpha.HasValue Then
					' Neighbouring pieces agree at each breakpoint: at 1.8 degrees the log piece
					' gives -135.7 + 17.74 × 0.255 ≈ -131.17 and the quadratic gives -134 + 0.89 ×
					' 3.24 ≈ -131.12.
					If dAlpha.Value < 0.23 Then
						PFD = -147
					ElseIf dAlpha.Value < 1.8 Then
						PFD = -135.7 + 17.74 * Math.Log10(dAlpha.Value)
					ElseIf dAlpha.Value < 5 Then
						' At 5 degrees this gives -134 + 0.89 × 25 = -111.75, and the next piece
						' gives -129.2 + 25 × 0.699 ≈ -111.73.
						PFD = -134 + 0.89 * dAlpha.Value ^ 2
					ElseIf dAlpha.Value < 10.57 Then
						PFD = -129.2 + 25 * Math.Log10(dAlpha.Value)
					Else
						' Equals the last curve at its end: -129.2 + 25 × log10(10.57) ≈ -129.2 +
						' 25.6 = -103.6.
						PFD = -103.6
					End If

					Return PFD
				Else
					Throw New LimitException("No geocentric angular separation could be calculated")
				End If

			Else
				Throw New LimitException("No Interferer data was found")
			End If

		Else
			Throw New LimitException("No Victim data was found")
		End If
	End Function

	Public Overrides Function RequireVictim() As Boolean
		Return True
	End Function

	Public Overrides Function Clone() As interfaceLimit
		Return New Appendix30Annex1Case3a With {
			.Name = Name,
			.Description = Description,
			.blnEnabled = blnEnabled}
	End Function

	Public Overrides Function SortOrder() As Integer
		Return 103
	End Function
End Class

''' <summary>
''' Mirror of Case 3a with the plans swapped: an AP30_A_R2 interferer against an AP30 victim, or
''' against an unplanned victim whose service classes include FSS.
''' </summary>
<Serializable()> Public Class Appendix30Annex1Case3b
	Inherits StandardFixed

	Sub New()
		Name = "Appendix 30 Annex 1 Coordination Trigger (Case 3b)"
		Description = "Coordination trigger under AP30#4.2.3A, AP30#4.2.3B or AP30#4.2.3F"

		PFD_ReferenceBandwidth = 27000
	End Sub

	Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
		If iGroup IsNot Nothing AndAlso
			iGroup.Parent IsNot Nothing AndAlso
			iGroup.Parent.Parent IsNot Nothing Then
			If vGroup IsNot Nothing AndAlso
				vGroup.Parent IsNot Nothing AndAlso
				vGroup.Parent.Parent IsNot Nothing Then
				' A victim with PlanID None passes only if its own group, not its notice, lists
				' FSS among its ServiceClasses.
				If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 Then
					If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
						strMessage = ""
						Return True
					ElseIf vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso
						vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then
						strMessage = ""
						Return True
					Else
						strMessage = "Victim needs to be an Appendix 30 Region 1 or 3 plan, list, or unplanned FSS notice"
					End If
				Else
					strMessage = "Inteferer needs to be an Appendix 30 Region 2 plan or mod notice"
				End If
			Else
				strMessage = "Victim data required"
			End If
		Else
			strMessage = "Interferer data required"
		End If

		Return False
	End Function

	Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
		If vGroup IsNot Nothing AndAlso
			vGroup.Parent IsNot Nothing AndAlso
			vGroup.Parent.Parent IsNot Nothing Then
			If iGroup IsNot Nothing AndAlso
					iGroup.Parent IsNot Nothing AndAlso
					iGroup.Parent.Parent IsNot Nothing Then
				Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
				If dAlpha.HasValue Then
					' Breakpoints differ from Case 3a: at 2 degrees the log piece gives ≈ -130.36
					' and the quadratic -136.7 + 1.66 × 4 = -130.06; at 3.59 both give about
					' -115.3.
					If dAlpha.Value < 0.23 Then
						PFD = -147
					ElseIf dAlpha.Value < 2 Then
						PFD = -135.7 + 17.74 * Math.Log10(dAlpha.Value)
					ElseIf dAlpha.Value < 3.59 Then
						PFD = -136.7 + 1.66 * dAlpha.Value ^ 2
					ElseIf dAlpha.Value < 10.57 Then
						PFD = -129.2 + 25 * Math.Log10(dAlpha.Value)
					Else
						PFD = -103.6
					End If

					Return PFD
				Else
					Throw New LimitException("No geocentric angular separation could be calculated")
				End If

			Else
				Throw New LimitException("No Interferer data was found")
			End If

		Else
			Throw New LimitException("No Victim data was found")
		End If
	End Function

	Public Overrides Function RequireVictim() As Boolean
		Return True
	End Function

	Public Overrides Function Clone() As interfaceLimit
		Return New Appendix30Annex1Case3b With {
			.Name = Name,
			.Description = Description,
			.blnEnabled = blnEnabled}
	End Function

	Public Overrides Function SortOrder() As Integer
		Return 104
	End Function
End Class

''' <summary>
''' Limit against terrestrial services: used only without a victim, and driven by the angle of
''' arrival at the earth station rather than by the separation between two satellites.
''' </summary>
<Serializable()> Public Class Appendix30Annex1Case4
	Inherits StandardFixed

	Sub New()
		Name = "Appendix 30 Annex 1 Coordination Trigger (Case 4)"
		Description = "Coordination trigger under AP30#4.1.1D or AP30#4.2.3D with respect to terrestrial services."

		' Evaluates to 4, written as a quotient of two scaled constants; the other classes use
		' 27000 or 40.
		PFD_ReferenceBandwidth = 4000000.0F / 1000000
	End Sub

	''' <summary>
	''' The victim must be Nothing; a present victim is rejected before the interferer is examined.
	''' Either AP30 plan on the interferer is accepted.
	''' </summary>
	Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
		If vGroup Is Nothing Then
			If iGroup IsNot Nothing AndAlso
				iGroup.Parent IsNot Nothing AndAlso
				iGroup.Parent.Parent IsNot Nothing Then
				If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 OrElse iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
					strMessage = ""
					Return True
				Else
					strMessage = "Interferer needs to be an Appendix 30 notice"
				End If
			Else
				strMessage = "Interferer data required"
			End If
		Else
			strMessage = "This limit only applies when no victim is specified"
		End If

		Return False
	End Function

	''' <summary>
	''' Ignores both groups and reads the satellite longitude and earth station location from obj. A
	''' failed angle-of-arrival calculation throws a LimitException.
	''' </summary>
	Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
		Dim dAOA = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)
		If dAOA.HasValue Then
			' Flat at -148 up to 5 degrees, rising 0.5 per degree to 25 degrees, then flat at
			' -138. For example, 15 degrees gives -148 + 0.5 × (15 - 5) = -143, and 25 gives -138,
			' matching the top step.
			If dAOA.Value <= 5 Then
				PFD = -148
			ElseIf dAOA <= 25 Then
				PFD = -148 + 0.5 * (dAOA.Value - 5)
			Else
				PFD = -138
			End If

			Return PFD
		Else
			Throw New LimitException("No angle of arrival could be calculated")
		End If
	End Function

	Public Overrides Function Clone() As interfaceLimit
		Return New Appendix30Annex1Case4 With {
			.Name = Name,
			.Description = Description,
			.blnEnabled = blnEnabled}
	End Function

	Public Overrides Function SortOrder() As Integer
		Return 105
	End Function
End Class

''' <summary>
''' Limit for an AP30 interferer against an unplanned victim, or for an AP30_A_R2 interferer against
''' an unplanned victim with notification reason B or the FSS service class. Values sit lower than
''' Case 3 and use reference bandwidth 40.
''' </summary>
<Serializable()> Public Class Appendix30Annex1Case6a
	Inherits StandardFixed

	Sub New()
		Name = "Appendix 30 Annex 1 Coordination Trigger (Case 6a)"
		Description = "Coordination trigger under AP30#4.1.1E or AP30#4.2.3E"

		PFD_ReferenceBandwidth = 40
	End Sub

	''' <summary>
	''' Any plan combination not matched below drops out of the nested Ifs to one shared notice-type
	''' message.
	''' </summary>
	Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
		If iGroup IsNot Nothing AndAlso
			iGroup.Parent IsNot Nothing AndAlso
			iGroup.Parent.Parent IsNot Nothing Then
			If vGroup IsNot Nothing AndAlso
				vGroup.Parent IsNot Nothing AndAlso
				vGroup.Parent.Parent IsNot Nothing Then
				' With an AP30 interferer the victim needs only PlanID None, without the reason or
				' service-class test used for AP30_A_R2 interferers.
				If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 Then
					If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then
						strMessage = ""
						Return True
					End If
				ElseIf iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30_A_R2 Then
					If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso
						vGroup.Parent.Parent.NotificationReason = FilingData.NoticeData.typNotificationReason.B Then
						strMessage = ""
						Return True
					ElseIf vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso
						vGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then
						strMessage = ""
						Return True
					End If
				End If

				strMessage = "Victim and Inteferer needs to be of the correct notice type"
			Else
				strMessage = "Victim data required"
			End If
		Else
			strMessage = "Interferer data required"
		End If

		Return False
	End Function
	Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
		If vGroup IsNot Nothing AndAlso
			vGroup.Parent IsNot Nothing AndAlso
			vGroup.Parent.Parent IsNot Nothing Then
			If iGroup IsNot Nothing AndAlso
					iGroup.Parent IsNot Nothing AndAlso
					iGroup.Parent.Parent IsNot Nothing Then
				Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
				If dAlpha.HasValue Then
					' The floor meets the log piece at 0.054 degrees: -164 + 17.74 × log10(0.054)
					' ≈ -164 - 22.49 = -186.49. The cap of -131.9 equals -157.5 + 25.6 at 10.57
					' degrees.
					If dAlpha.Value < 0.054 Then
						PFD = -186.5
					ElseIf dAlpha.Value < 2 Then
						PFD = -164 + 17.74 * Math.Log10(dAlpha.Value)
					ElseIf dAlpha.Value < 3.59 Then
						PFD = -165 + 1.66 * dAlpha.Value ^ 2
					ElseIf dAlpha.Value < 10.57 Then
						PFD = -157.5 + 25 * Math.Log10(dAlpha.Value)
					Else
						PFD = -131.9
					End If

					Return PFD
				Else
					Throw New LimitException("No geocentric angular separation could be calculated")
				End If

			Else
				Throw New LimitException("No Interferer data was found")
			End If

		Else
			Throw New LimitException("No Victim data was found")
		End If
	End Function

	Public Overrides Function RequireVictim() As Boolean
		Return True
	End Function

	Public Overrides Function Clone() As interfaceLimit
		Return New Appendix30Annex1Case6a With {
			.Name = Name,
			.Description = Description,
			.blnEnabled = blnEnabled}
	End Function

	Public Overrides Function SortOrder() As Integer
		Return 106
	End Function
End Class

''' <summary>
''' Narrow variant of Case 6a limited to fixed orbital arcs and to victims whose findings predate a
''' fixed cutoff, with an added earth-station territory check and a cached service area.
''' </summary>
<Serializable()> Public Class Appendix30Annex1Case6b
	Inherits StandardFixed

	Sub New()
		Name = "Appendix 30 Annex 1 Coordination Trigger (Case 6b)"
		Description = "Coordination trigger under AP30#4.1.1E, special case for assignment in the Region 1 and 3 list in the orbital arc 105E to 129E affecting an administraiton in Region 3 in the orbital arc 110E to 124E"

		PFD_ReferenceBandwidth = 40
	End Sub

	Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
		If iGroup IsNot Nothing AndAlso
			iGroup.Parent IsNot Nothing AndAlso
			iGroup.Parent.Parent IsNot Nothing Then
			If vGroup IsNot Nothing AndAlso
				vGroup.Parent IsNot Nothing AndAlso
				vGroup.Parent.Parent IsNot Nothing Then
				' Both arc bounds are inclusive, and a missing interferer orbital position fails
				' the test. A pair that fails here, or fails the victim arc test below, falls
				' through to the shared message.
				If iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.AP30 AndAlso
					iGroup.Parent.Parent.OrbitalPosition IsNot Nothing AndAlso
					iGroup.Parent.Parent.OrbitalPosition.Value >= 105 AndAlso
					iGroup.Parent.Parent.OrbitalPosition.Value <= 129 AndAlso
					vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then
					If vGroup.Parent.Parent.OrbitalPosition IsNot Nothing AndAlso
						vGroup.Parent.Parent.OrbitalPosition.Value >= 110 AndAlso
						vGroup.Parent.Parent.OrbitalPosition.Value <= 124 Then
						Dim K_Finding = vGroup.FindFinding("K")
						Dim J_Finding = vGroup.FindFinding("J")
						Dim I_Finding = vGroup.FindFinding("I")
						If K_Finding IsNot Nothing AndAlso
							J_Finding IsNot Nothing AndAlso
							I_Finding IsNot Nothing AndAlso
							K_Finding.FindingDate IsNot Nothing AndAlso
							J_Finding.FindingDate IsNot Nothing AndAlso
							I_Finding.FindingDate IsNot Nothing AndAlso
							K_Finding.FindingDate.Value < #03/30/2002# AndAlso
							J_Finding.FindingDate.Value < #03/30/2002# AndAlso
									I_Finding.FindingDate.Value < #03/30/2002# Then
							strMessage = ""
							Return True
						Else
							strMessage = "Victim data information needs to have been received before specific dates"
							Return False
						End If
					End If
				End If

				strMessage = "Victim and Inteferer needs to be of the correct notice type and in the correct orbital arc"
			Else
				strMessage = "Victim data required"
			End If
		Else
			strMessage = "Interferer data required"
		End If

		Return False
	End Function

	''' <summary>
	''' Overload that also takes a point: the earth-station point must resolve through AdminLookup
	''' to the same administration code as the victim notice. The interferer is not examined here.
	''' </summary>
	Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As PointF, ByRef strMessage As String) As Boolean
		If vGroup IsNot Nothing AndAlso
			vGroup.Parent IsNot Nothing AndAlso
			vGroup.Parent.Parent IsNot Nothing Then
			Dim strAdmin As String = ""
			' A failed lookup is reported apart from a mismatch, so the caller can tell an unknown
			' location from one outside the territory.
			If SharedRoutines.AdminLookup(pt, strAdmin) Then
				If strAdmin = vGroup.Parent.Parent.Admin Then
					strMessage = ""
					Return True
				Else
					strMessage = "Earth Station not in territory of notifying administration"
				End If
			Else
				strMessage = "Unable to check location is in territory of notifying administration"
			End If
		Else
			strMessage = "Required Victim data missing"
		End If

		Return False
	End Function

	''' <summary>
	''' Neither cache field is serialized, so a deserialized or cloned instance starts empty and
	''' rebuilds the region on first use.
	''' </summary>
	<NonSerialized()> Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA
	<NonSerialized()> Private cachedGroup As Coordination.Data.cGroupData
	Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
		' Built from the call's iGroup and returned unchanged while the same iGroup is passed again.
		If cachedRegion Is Nothing OrElse cachedGroup IsNot iGroup Then
			' The service area is built for the interferer notice's own administration.
			cachedRegion = SharedRoutines.ConstructApplicableAreaByITUCode(iGroup, iGroup.Parent.Parent.Admin)
			cachedGroup = iGroup
		End If
		Return cachedRegion
	End Function

	Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
		If vGroup IsNot Nothing AndAlso
			vGroup.Parent IsNot Nothing AndAlso
			vGroup.Parent.Parent IsNot Nothing Then
			If iGroup IsNot Nothing AndAlso
					iGroup.Parent IsNot Nothing AndAlso
					iGroup.Parent.Parent IsNot Nothing Then
				Dim dAlpha = vGroup.Parent.Parent.CalculateGeoCentricAngle(iGroup.Parent.Parent)
				If dAlpha.HasValue Then
					' Uses the Case 3a breakpoints with Case 6a's levels: at 1.8 degrees the log
					' piece gives ≈ -159.47 and the quadratic -162.3 + 0.89 × 3.24 ≈ -159.42; at 5
					' degrees both give about -140.0.
					If dAlpha.Value < 0.054 Then
						PFD = -186.5
					ElseIf dAlpha.Value < 1.8 Then
						PFD = -164 + 17.74 * Math.Log10(dAlpha.Value)
					ElseIf dAlpha.Value < 5 Then
						PFD = -162.3 + 0.89 * dAlpha.Value ^ 2
					ElseIf dAlpha.Value < 10.57 Then
						PFD = -157.5 + 25 * Math.Log10(dAlpha.Value)
					Else
						PFD = -131.9
					End If

					Return PFD
				Else
					Throw New LimitException("No geocentric angular separation could be calculated")
				End If

			Else
				Throw New LimitException("No Interferer data was found")
			End If

		Else
			Throw New LimitException("No Victim data was found")
		End If
	End Function

	Public Overrides Function RequireVictim() As Boolean
		Return True
	End Function

	''' <summary>
	''' The new instance is built without cachedRegion or cachedGroup, so a clone recomputes its
	''' applicable region.
	''' </summary>
	Public Overrides Function Clone() As interfaceLimit
		Return New Appendix30Annex1Case6b With {
			.Name = Name,
			.Description = Description,
			.blnEnabled = blnEnabled}
	End Function

	Public Overrides Function SortOrder() As Integer
		Return 107
	End Function
End Class
End Namespace
