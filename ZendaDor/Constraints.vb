' Holds a list of Constraint objects. Its filter methods build new lists from clones of the
' matching constraints. Its Apply methods pass each enabled constraint to its own condition, which
' acts on a downlink, uplink or bidirectional result and on a shared message collection.
' SortByPriority reorders the list in place.
Imports System.Collections.Generic
<Serializable()> Public Class Constraints
	Inherits System.Collections.Generic.List(Of Constraint)
	''' <summary>
	''' Keeps an enabled constraint if its scope gives anything other than No for either non-null
	''' argument. If both arguments are null, every enabled constraint is kept.
	''' </summary>
	Public Function Applies(ByVal vData As Object, ByVal iData As Object) As Constraints
		Dim lst As New Constraints
		For Each cons As Constraint In Me
			If cons.blnEnabled Then
				If (Not (vData Is Nothing) AndAlso (Not (iData Is Nothing))) Then
					If (cons.Applies(vData) <> Scope.enumScopeApplies.No) OrElse (cons.Applies(iData) <> Scope.enumScopeApplies.No) Then
						lst.Add(cons.Clone)
					End If
				ElseIf (Not (vData Is Nothing)) Then
					If (cons.Applies(vData) <> Scope.enumScopeApplies.No) Then
						lst.Add(cons.Clone)
					End If
				ElseIf (Not (iData Is Nothing)) Then
					If (cons.Applies(iData) <> Scope.enumScopeApplies.No) Then
						lst.Add(cons.Clone)
					End If
				Else
					lst.Add(cons.Clone)
				End If
			End If
		Next
		Return lst
	End Function
	Public Function AppliesByFrequency(ByVal freq As Frequencies) As Constraints
		Dim lst As New Constraints
		For Each cons As Constraint In Me
			If cons.blnEnabled Then
				If (cons.AppliesByFrequency(freq) <> Scope.enumScopeApplies.No) Then
					lst.Add(cons.Clone)
				End If
			End If
		Next
		Return lst
	End Function
	''' <summary>
	''' Disabled constraints are kept too, because there is no blnEnabled check here. Indexes
	''' outside the list are ignored, and the result follows list order. For example, {2, 0} on a
	''' three-item list gives clones of items 0 and 2.
	''' </summary>
	Public Function RestrictByIndexes(ByVal lst As HashSet(Of Integer)) As Constraints
		Dim lstRes As New Constraints
		For k As Integer = 0 To Count - 1
			If lst.Contains(k) Then
				lstRes.Add(Me(k).Clone)
			End If
		Next
		Return lstRes
	End Function
	''' <summary>
	''' Conditions run in list order on the same obj and objMessages, so calling SortByPriority
	''' beforehand decides which one acts first.
	''' </summary>
	Public Sub ApplyDown(ByRef obj As Coordination.CI.ResultDownlink, ByRef objMessages As Coordination.CI.Messages)
		For Each cons As Constraint In Me
			If cons.blnEnabled Then
				cons.objCondition.ApplyDown(cons, obj, objMessages)
			End If
		Next
	End Sub
	Public Sub ApplyUp(ByRef obj As Coordination.CI.ResultUplink, ByRef objMessages As Coordination.CI.Messages)
		For Each cons As Constraint In Me
			If cons.blnEnabled Then
				cons.objCondition.ApplyUp((cons), obj, objMessages)
			End If
		Next
	End Sub
	Public Sub ApplyBi(ByRef obj As Coordination.CI.ResultBI, ByRef objMessages As Coordination.CI.Messages)
		For Each cons As Constraint In Me
			If cons.blnEnabled Then
				cons.objCondition.ApplyBi((cons), obj, objMessages)
			End If
		Next
	End Sub
	<Serializable()> Public Class ConstraintSorterByPriority : Implements IComparer(Of Constraint)
		Public Function Compare(ByVal x As ZendaDor.Constraint, ByVal y As ZendaDor.Constraint) As Integer Implements System.Collections.Generic.IComparer(Of ZendaDor.Constraint).Compare
			' Sorts in ascending Priority order, lowest first. List.Sort is unstable, so
			' constraints with equal priority may swap places.
			Return x.objCondition.Priority.CompareTo(y.objCondition.Priority)
		End Function
	End Class
	Public Sub SortByPriority()
		Me.Sort(New ConstraintSorterByPriority)
	End Sub
	''' <summary>
	''' Clones every constraint, including disabled ones.
	''' </summary>
	Public Function Clone() As Constraints
		Dim lst As New Constraints
		For Each cons In Me
			lst.Add(cons.Clone)
		Next
		Return lst
	End Function
End Class
