' Builds the drop-down menus that send output from the selected tree node to a new window or to
' one already open, for four analysis kinds, three plot kinds and a network summary. Each toolbar
' and main-menu drop-down is cleared and rebuilt on opening by a Build function. That function
' passes an empty list to an On...DropDown method and turns whatever windows the list then holds
' into "To '<title>'" entries, with each window stored in the entry's Tag. A click handler checks
' objDataSource.Exists(Me.ParentForm, True) and then raises the matching On...Output method. That
' method receives the selected node's criteria and either the tagged window or Nothing for a new
' one.
Partial Public Class ctrlOutputTree : Inherits System.Windows.Forms.UserControl

End Class

#Region "Analysis Nodes"

Partial Public Class ctrlOutputTree

#Region "PFD Down Results"

	''' <summary>
	''' Builds the PFD downlink drop-down: a fixed "To New" entry with Victim and Interferer
	''' sub-items, then a separator and one two-level entry per listed window. For example, if two
	''' windows come back, the result holds four items: "To New", the separator and two "To
	''' '&lt;title&gt;'" entries.
	''' </summary>
	Private Function AnalysisPFDDown_BuildCoordinationMenuItems() As List(Of ToolStripItem)
		' The list starts empty and is only filled through e, so its contents after the next call
		' decide which existing targets appear.
		Dim e As FormListEventArgs = New FormListEventArgs(New List(Of frmAnalysis_PFDDownlink))

		' This call has to run before e.lst is read below; if it came later, no existing windows
		' would ever be listed.
		Me.OnSRSAnalysisPFDDownDropDown(e)

		'create menu items
		Dim lstItems As List(Of ToolStripItem) = New List(Of ToolStripItem)
		Dim itemNew As ToolStripMenuItem
		Dim itemNewCoordination As ToolStripItem

		itemNew = New ToolStripMenuItem("To New")
		itemNewCoordination = itemNew.DropDownItems.Add("Victim Data")
		' Both "To New" sub-items share one handler, which tells them apart only by this Name.
		' Renaming either string here also needs the matching Case in
		' toolSRSAnalysisPFDDownNew_Click changed, or the click silently does nothing.
		itemNewCoordination.Name = "toolSRSAnalysisPFDDownNewVictim"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisPFDDownNew_Click
		itemNewCoordination = itemNew.DropDownItems.Add("Interferer Data")
		itemNewCoordination.Name = "toolSRSAnalysisPFDDownNewInterferer"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisPFDDownNew_Click
		lstItems.Add(itemNew)

		'add existing coordination menu items
		If e.lst.Count > 0 Then
			' The separator is added only when at least one window was listed, so an empty list
			' yields just "To New" with no trailing separator.
			lstItems.Add(New ToolStripSeparator)
		End If

		For Each g As frmAnalysis_PFDDownlink In e.lst
			Dim item As ToolStripMenuItem
			Dim itemCoordination As ToolStripItem

			item = New ToolStripMenuItem("To '" & g.Text & "'")
			itemCoordination = item.DropDownItems.Add("Victim Data")
			' Both sub-items of one entry carry the same window g. The attached handler, not the
			' Tag, decides between victim and interferer output.
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisPFDDownExistingVictim_Click
			itemCoordination = item.DropDownItems.Add("Interferer Data")
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisPFDDownExistingInterferer_Click
			lstItems.Add(item)
		Next

		Return lstItems
	End Function

	''' <summary>
	''' Serves both "To New" sub-items and dispatches on the sender's Name. A sender that isn't a
	''' ToolStripItem, or whose Name matches neither Case, produces no output.
	''' </summary>
	Private Sub toolSRSAnalysisPFDDownNew_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem Then
			Select Case DirectCast(sender, ToolStripItem).Name
				Case "toolSRSAnalysisPFDDownNewVictim"
					' Output is raised only when the data-source check passes. The FormEventArgs
					' carries Nothing as the form, where the existing-target handlers pass the
					' tagged window instead.
					If objDataSource.Exists(Me.ParentForm, True) Then
						' Criteria come from the tree's selected node at click time, not from when
						' the menu was built.
						Me.OnSRSAnalysisPFDDownOutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
				Case "toolSRSAnalysisPFDDownNewInterferer"
					If objDataSource.Exists(Me.ParentForm, True) Then
						Me.OnSRSAnalysisPFDDownOutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
			End Select
		End If
	End Sub

	Private Sub toolSRSAnalysisPFDDownExistingVictim_Click(ByVal sender As Object, ByVal e As EventArgs)
		' AndAlso short-circuits from left to right, so the Tag is null-checked and type-checked
		' before the CType below. The data-source check runs only for a properly tagged item.
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_PFDDownlink AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisPFDDownOutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_PFDDownlink)))
		End If
	End Sub

	Private Sub toolSRSAnalysisPFDDownExistingInterferer_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_PFDDownlink AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisPFDDownOutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_PFDDownlink)))
		End If
	End Sub

	Private Sub toolSRSAnalysisPFDDown_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSAnalysisPFDDown.DropDownOpening
		' Items are created fresh by the builder on each opening, so the old ones must be cleared
		' first or entries would pile up. Rebuilding also makes the menu reflect the windows
		' reported at this moment.
		Me.toolSRSAnalysisPFDDown.DropDownItems.Clear()
		Me.toolSRSAnalysisPFDDown.DropDownItems.AddRange(AnalysisPFDDown_BuildCoordinationMenuItems.ToArray)
	End Sub

	Private Sub mnuSRSAnalysisPFDDown_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSRSAnalysisPFDDown.DropDownOpening
		' The main-menu copy is rebuilt separately and gets its own item instances, because a
		' ToolStripItem can belong to only one owner collection at a time.
		Me.mnuSRSAnalysisPFDDown.DropDownItems.Clear()
		Me.mnuSRSAnalysisPFDDown.DropDownItems.AddRange(AnalysisPFDDown_BuildCoordinationMenuItems.ToArray)
	End Sub

#End Region

#Region "Appendix 8 Data"

	''' <summary>
	''' Same shape as the PFD downlink builder, but with Appendix 8 windows, names and On...
	''' methods.
	''' </summary>
	Private Function AnalysisAP8_BuildCoordinationMenuItems() As List(Of ToolStripItem)
		Dim e As FormListEventArgs = New FormListEventArgs(New List(Of frmAnalysis_Appendix8))

		Me.OnSRSAnalysisAP8DropDown(e)

		'create menu items
		Dim lstItems As List(Of ToolStripItem) = New List(Of ToolStripItem)
		Dim itemNew As ToolStripMenuItem
		Dim itemNewCoordination As ToolStripItem

		itemNew = New ToolStripMenuItem("To New")
		itemNewCoordination = itemNew.DropDownItems.Add("Victim Data")
		' This Name must match the Case strings in toolSRSAnalysisAP8New_Click.
		itemNewCoordination.Name = "toolSRSAnalysisAP8NewVictim"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisAP8New_Click
		itemNewCoordination = itemNew.DropDownItems.Add("Interferer Data")
		itemNewCoordination.Name = "toolSRSAnalysisAP8NewInterferer"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisAP8New_Click
		lstItems.Add(itemNew)

		'add existing coordination menu items
		If e.lst.Count > 0 Then
			lstItems.Add(New ToolStripSeparator)
		End If

		For Each g As frmAnalysis_Appendix8 In e.lst
			Dim item As ToolStripMenuItem
			Dim itemCoordination As ToolStripItem

			item = New ToolStripMenuItem("To '" & g.Text & "'")
			itemCoordination = item.DropDownItems.Add("Victim Data")
			' The Tag is what toolSRSAnalysisAP8ExistingVictim_Click and the interferer handler
			' cast back to frmAnalysis_Appendix8.
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisAP8ExistingVictim_Click
			itemCoordination = item.DropDownItems.Add("Interferer Data")
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisAP8ExistingInterferer_Click
			lstItems.Add(item)
		Next

		Return lstItems
	End Function

	''' <summary>
	''' Dispatches on Name exactly like the PFD downlink "To New" handler. Each branch repeats the
	''' data-source check before raising output.
	''' </summary>
	Private Sub toolSRSAnalysisAP8New_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem Then
			Select Case DirectCast(sender, ToolStripItem).Name
				Case "toolSRSAnalysisAP8NewVictim"
					If objDataSource.Exists(Me.ParentForm, True) Then
						Me.OnSRSAnalysisAP8OutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
				Case "toolSRSAnalysisAP8NewInterferer"
					If objDataSource.Exists(Me.ParentForm, True) Then
						Me.OnSRSAnalysisAP8OutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
			End Select
		End If
	End Sub

	Private Sub toolSRSAnalysisAP8ExistingVictim_Click(ByVal sender As Object, ByVal e As EventArgs)
		' The Tag must be a frmAnalysis_Appendix8. An item tagged with another window type is
		' ignored even if the data source exists.
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_Appendix8 AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisAP8OutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_Appendix8)))
		End If
	End Sub

	Private Sub toolSRSAnalysisAP8ExistingInterferer_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_Appendix8 AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisAP8OutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_Appendix8)))
		End If
	End Sub

	Private Sub toolSRSAnalysisAP8_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSAnalysisAP8.DropDownOpening
		' Clears and rebuilds on each opening so that closed or newly opened Appendix 8 windows
		' are reflected.
		Me.toolSRSAnalysisAP8.DropDownItems.Clear()
		Me.toolSRSAnalysisAP8.DropDownItems.AddRange(AnalysisAP8_BuildCoordinationMenuItems.ToArray)
	End Sub

	Private Sub mnuSRSAnalysisAP8_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSRSAnalysisAP8.DropDownOpening
		Me.mnuSRSAnalysisAP8.DropDownItems.Clear()
		Me.mnuSRSAnalysisAP8.DropDownItems.AddRange(AnalysisAP8_BuildCoordinationMenuItems.ToArray)
	End Sub

#End Region

#Region "Appendix 30B A4 Data"

	''' <summary>
	''' Same shape as the other analysis builders, for Appendix 30B A4 windows.
	''' </summary>
	Private Function AnalysisAP30B_A4_BuildCoordinationMenuItems() As List(Of ToolStripItem)
		Dim e As FormListEventArgs = New FormListEventArgs(New List(Of frmAnalysis_Appendix30B_A4))

		Me.OnSRSAnalysisAP30B_A4DropDown(e)

		'create menu items
		Dim lstItems As List(Of ToolStripItem) = New List(Of ToolStripItem)
		Dim itemNew As ToolStripMenuItem
		Dim itemNewCoordination As ToolStripItem

		itemNew = New ToolStripMenuItem("To New")
		itemNewCoordination = itemNew.DropDownItems.Add("Victim Data")
		' This Name must match the Case strings in toolSRSAnalysisAP30B_A4New_Click.
		itemNewCoordination.Name = "toolSRSAnalysisAP30B_A4NewVictim"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisAP30B_A4New_Click
		itemNewCoordination = itemNew.DropDownItems.Add("Interferer Data")
		itemNewCoordination.Name = "toolSRSAnalysisAP30B_A4NewInterferer"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisAP30B_A4New_Click
		lstItems.Add(itemNew)

		'add existing coordination menu items
		If e.lst.Count > 0 Then
			lstItems.Add(New ToolStripSeparator)
		End If

		For Each g As frmAnalysis_Appendix30B_A4 In e.lst
			Dim item As ToolStripMenuItem
			Dim itemCoordination As ToolStripItem

			' The window title is read while the menu is built, so a window retitled later shows
			' its old title until the menu is opened again.
			item = New ToolStripMenuItem("To '" & g.Text & "'")
			itemCoordination = item.DropDownItems.Add("Victim Data")
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisAP30B_A4ExistingVictim_Click
			itemCoordination = item.DropDownItems.Add("Interferer Data")
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisAP30B_A4ExistingInterferer_Click
			lstItems.Add(item)
		Next

		Return lstItems
	End Function

	''' <summary>
	''' Same Name-based dispatch as the other "To New" handlers. Victim and interferer output differ
	''' only in which On... method is called.
	''' </summary>
	Private Sub toolSRSAnalysisAP30B_A4New_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem Then
			Select Case DirectCast(sender, ToolStripItem).Name
				Case "toolSRSAnalysisAP30B_A4NewVictim"
					If objDataSource.Exists(Me.ParentForm, True) Then
						Me.OnSRSAnalysisAP30B_A4OutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
				Case "toolSRSAnalysisAP30B_A4NewInterferer"
					If objDataSource.Exists(Me.ParentForm, True) Then
						Me.OnSRSAnalysisAP30B_A4OutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
			End Select
		End If
	End Sub

	Private Sub toolSRSAnalysisAP30B_A4ExistingVictim_Click(ByVal sender As Object, ByVal e As EventArgs)
		' The criteria and the tagged frmAnalysis_Appendix30B_A4 window travel together in one
		' FormEventArgs.
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_Appendix30B_A4 AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisAP30B_A4OutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_Appendix30B_A4)))
		End If
	End Sub

	Private Sub toolSRSAnalysisAP30B_A4ExistingInterferer_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_Appendix30B_A4 AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisAP30B_A4OutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_Appendix30B_A4)))
		End If
	End Sub

	Private Sub toolSRSAnalysisAP30B_A4_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSAnalysisAP30B_A4.DropDownOpening
		' Rebuilds the toolbar drop-down from a fresh list on each opening.
		Me.toolSRSAnalysisAP30B_A4.DropDownItems.Clear()
		Me.toolSRSAnalysisAP30B_A4.DropDownItems.AddRange(AnalysisAP30B_A4_BuildCoordinationMenuItems.ToArray)
	End Sub

	Private Sub mnuSRSAnalysisAP30B_A4_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSRSAnalysisAP30B_A4.DropDownOpening
		Me.mnuSRSAnalysisAP30B_A4.DropDownItems.Clear()
		Me.mnuSRSAnalysisAP30B_A4.DropDownItems.AddRange(AnalysisAP30B_A4_BuildCoordinationMenuItems.ToArray)
	End Sub

#End Region

#Region "CI Data"

	''' <summary>
	''' Same shape as the other analysis builders, for CI windows.
	''' </summary>
	Private Function AnalysisCI_BuildCoordinationMenuItems() As List(Of ToolStripItem)
		Dim e As FormListEventArgs = New FormListEventArgs(New List(Of frmAnalysis_CI))

		Me.OnSRSAnalysisCIDropDown(e)

		'create menu items
		Dim lstItems As List(Of ToolStripItem) = New List(Of ToolStripItem)
		Dim itemNew As ToolStripMenuItem
		Dim itemNewCoordination As ToolStripItem

		itemNew = New ToolStripMenuItem("To New")
		itemNewCoordination = itemNew.DropDownItems.Add("Victim Data")
		' This Name must match the Case strings in toolSRSAnalysisCINew_Click.
		itemNewCoordination.Name = "toolSRSAnalysisCINewVictim"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisCINew_Click
		itemNewCoordination = itemNew.DropDownItems.Add("Interferer Data")
		itemNewCoordination.Name = "toolSRSAnalysisCINewInterferer"
		AddHandler itemNewCoordination.Click, AddressOf toolSRSAnalysisCINew_Click
		lstItems.Add(itemNew)

		'add existing coordination menu items
		If e.lst.Count > 0 Then
			lstItems.Add(New ToolStripSeparator)
		End If

		For Each g As frmAnalysis_CI In e.lst
			Dim item As ToolStripMenuItem
			Dim itemCoordination As ToolStripItem

			' Each window gets one entry whose two sub-items share the window as their Tag.
			item = New ToolStripMenuItem("To '" & g.Text & "'")
			itemCoordination = item.DropDownItems.Add("Victim Data")
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisCIExistingVictim_Click
			itemCoordination = item.DropDownItems.Add("Interferer Data")
			itemCoordination.Tag = g
			AddHandler itemCoordination.Click, AddressOf toolSRSAnalysisCIExistingInterferer_Click
			lstItems.Add(item)
		Next

		Return lstItems
	End Function

	''' <summary>
	''' Same Name-based dispatch as the other "To New" handlers.
	''' </summary>
	Private Sub toolSRSAnalysisCINew_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem Then
			Select Case DirectCast(sender, ToolStripItem).Name
				Case "toolSRSAnalysisCINewVictim"
					If objDataSource.Exists(Me.ParentForm, True) Then
						Me.OnSRSAnalysisCIOutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
				Case "toolSRSAnalysisCINewInterferer"
					If objDataSource.Exists(Me.ParentForm, True) Then
						Me.OnSRSAnalysisCIOutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), Nothing))
					End If
			End Select
		End If
	End Sub

	Private Sub toolSRSAnalysisCIExistingVictim_Click(ByVal sender As Object, ByVal e As EventArgs)
		' The Tag is checked to be a frmAnalysis_CI before it is cast and passed on with the
		' selected node's criteria.
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_CI AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisCIOutputVictim(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_CI)))
		End If
	End Sub

	Private Sub toolSRSAnalysisCIExistingInterferer_Click(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmAnalysis_CI AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAnalysisCIOutputInterferer(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmAnalysis_CI)))
		End If
	End Sub

	Private Sub toolSRSAnalysisCI_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSAnalysisCI.DropDownOpening
		' Clears the toolbar drop-down before adding the rebuilt items.
		Me.toolSRSAnalysisCI.DropDownItems.Clear()
		Me.toolSRSAnalysisCI.DropDownItems.AddRange(AnalysisCI_BuildCoordinationMenuItems.ToArray)
	End Sub

	Private Sub mnuSRSAnalysisCI_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSRSAnalysisCI.DropDownOpening
		Me.mnuSRSAnalysisCI.DropDownItems.Clear()
		Me.mnuSRSAnalysisCI.DropDownItems.AddRange(AnalysisCI_BuildCoordinationMenuItems.ToArray)
	End Sub

#End Region

#Region "Beam Data"
	''' <summary>
	''' Unlike the analysis builders, entries here have one level with no victim/interferer split.
	''' So "To New Diagram" gets its own Click handler, and each existing entry carries its window
	''' in its own Tag.
	''' </summary>
	Private Function BuildBeamMenuItems() As List(Of ToolStripItem)
		Dim e As FormListEventArgs = New FormListEventArgs(New List(Of frmBeamPlotter))

		Me.OnSRSBeamDropDown(e)

		'create menu items
		Dim lstItems As List(Of ToolStripItem) = New List(Of ToolStripItem)
		Dim itemNew As ToolStripMenuItem

		itemNew = New ToolStripMenuItem("To New Diagram")
		' New-diagram clicks are routed through toolSRSBeamNew_Click rather than a Name-based
		' dispatch.
		AddHandler itemNew.Click, AddressOf toolSRSBeamNew_Click
		lstItems.Add(itemNew)

		'add existing menu items
		If e.lst.Count > 0 Then
			lstItems.Add(New ToolStripSeparator)
		End If

		For Each frm As frmBeamPlotter In e.lst
			Dim item As ToolStripMenuItem

			item = New ToolStripMenuItem("To '" & frm.Text & "'")
			' toolSRSBeamExisting_Click reads this Tag and casts it to frmBeamPlotter.
			item.Tag = frm
			AddHandler item.Click, AddressOf toolSRSBeamExisting_Click
			lstItems.Add(item)
		Next

		Return lstItems
	End Function

	''' <summary>
	''' Delegates to toolSRS_Click with toolSRSBeam as sender and Nothing for the event args, so
	''' this path behaves as a click on that button does. This handler itself doesn't call
	''' objDataSource.Exists.
	''' </summary>
	Private Sub toolSRSBeamNew_Click(ByVal sender As Object, ByVal e As EventArgs)
		toolSRS_Click(Me.toolSRSBeam, Nothing)
	End Sub

	Private Sub toolSRSBeamExisting_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Raises OnSRSBeamOutput only for a frmBeamPlotter-tagged item, and only when the
		' data-source check passes.
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmBeamPlotter AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSBeamOutput(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmBeamPlotter)))
		End If
	End Sub

	Private Sub toolSRSBeam_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSBeam.DropDownOpening
		' Rebuilds on each opening so the listed beam windows match those currently reported.
		Me.toolSRSBeam.DropDownItems.Clear()
		Me.toolSRSBeam.DropDownItems.AddRange(BuildBeamMenuItems.ToArray)
	End Sub

	Private Sub mnuSRSBeam_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSRSBeam.DropDownOpening
		Me.mnuSRSBeam.DropDownItems.Clear()
		Me.mnuSRSBeam.DropDownItems.AddRange(BuildBeamMenuItems.ToArray)
	End Sub
#End Region

#Region "Frequency Data"
	''' <summary>
	''' Same one-level layout as the beam builder, for frmFreqPlotter windows.
	''' </summary>
	Private Function BuildFreqMenuItems() As List(Of ToolStripItem)
		Dim e As FormListEventArgs = New FormListEventArgs(New List(Of frmFreqPlotter))

		Me.OnSRSFreqDropDown(e)

		'create menu items
		Dim lstItems As List(Of ToolStripItem) = New List(Of ToolStripItem)
		Dim itemNew As ToolStripMenuItem

		itemNew = New ToolStripMenuItem("To New Diagram")
		' A "To New Diagram" click goes to toolSRSFreqNew_Click, which forwards to toolSRS_Click.
		AddHandler itemNew.Click, AddressOf toolSRSFreqNew_Click
		lstItems.Add(itemNew)

		'add existing menu items
		If e.lst.Count > 0 Then
			lstItems.Add(New ToolStripSeparator)
		End If

		For Each frm As frmFreqPlotter In e.lst
			Dim item As ToolStripMenuItem

			item = New ToolStripMenuItem("To '" & frm.Text & "'")
			' The window is stored on the entry itself, since there are no sub-items.
			item.Tag = frm
			AddHandler item.Click, AddressOf toolSRSFreqExisting_Click
			lstItems.Add(item)
		Next

		Return lstItems
	End Function

	Private Sub toolSRSFreqNew_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Passes toolSRSFreq as sender so that toolSRS_Click handles it as a click on that toolbar
		' button.
		toolSRS_Click(Me.toolSRSFreq, Nothing)
	End Sub

	Private Sub toolSRSFreqExisting_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Same guard chain as the beam handler. The Tag must be a frmFreqPlotter.
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmFreqPlotter AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSFreqOutput(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmFreqPlotter)))
		End If
	End Sub

	Private Sub toolSRSFreq_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSFreq.DropDownOpening
		' Clears the toolbar drop-down before adding the rebuilt items.
		Me.toolSRSFreq.DropDownItems.Clear()
		Me.toolSRSFreq.DropDownItems.AddRange(BuildFreqMenuItems.ToArray)
	End Sub

	Private Sub mnuSRSFreq_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSRSFreq.DropDownOpening
		Me.mnuSRSFreq.DropDownItems.Clear()
		Me.mnuSRSFreq.DropDownItems.AddRange(BuildFreqMenuItems.ToArray)
	End Sub
#End Region

#Region "Antenna"
	''' <summary>
	''' Same one-level layout as the beam builder, for frmESAntennaPlotter windows.
	''' </summary>
	Private Function BuildAntennaMenuItems() As List(Of ToolStripItem)
		Dim e As FormListEventArgs = New FormListEventArgs(New List(Of frmESAntennaPlotter))

		Me.OnSRSAntennaDropDown(e)

		'create menu items
		Dim lstItems As List(Of ToolStripItem) = New List(Of ToolStripItem)
		Dim itemNew As ToolStripMenuItem

		itemNew = New ToolStripMenuItem("To New Diagram")
		' A "To New Diagram" click goes to toolSRSAntennaNew_Click, which forwards to
		' toolSRS_Click.
		AddHandler itemNew.Click, AddressOf toolSRSAntennaNew_Click
		lstItems.Add(itemNew)

		'add existing menu items
		If e.lst.Count > 0 Then
			lstItems.Add(New ToolStripSeparator)
		End If

		For Each frm As frmESAntennaPlotter In e.lst
			Dim item As ToolStripMenuItem

			item = New ToolStripMenuItem("To '" & frm.Text & "'")
			' toolSRSAntennaExisting_Click casts this Tag back to frmESAntennaPlotter.
			item.Tag = frm
			AddHandler item.Click, AddressOf toolSRSAntennaExisting_Click
			lstItems.Add(item)
		Next

		Return lstItems
	End Function

	Private Sub toolSRSAntennaNew_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Passes toolSRSAntenna as sender so that toolSRS_Click handles it as a click on that
		' toolbar button.
		toolSRS_Click(Me.toolSRSAntenna, Nothing)
	End Sub

	Private Sub toolSRSAntennaExisting_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Raises OnSRSAntennaOutput with the selected node's criteria and the tagged window, and
		' only when the data source exists.
		If TypeOf sender Is ToolStripItem AndAlso DirectCast(sender, ToolStripItem).Tag IsNot Nothing AndAlso TypeOf DirectCast(sender, ToolStripItem).Tag Is frmESAntennaPlotter AndAlso objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnSRSAntennaOutput(New FormEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode), CType(DirectCast(sender, ToolStripItem).Tag, frmESAntennaPlotter)))
		End If
	End Sub

	Private Sub toolSRSAntenna_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolSRSAntenna.DropDownOpening
		' Rebuilds the toolbar drop-down from a fresh list on each opening.
		Me.toolSRSAntenna.DropDownItems.Clear()
		Me.toolSRSAntenna.DropDownItems.AddRange(BuildAntennaMenuItems.ToArray)
	End Sub

	Private Sub mnuSRSAntenna_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSRSAntenna.DropDownOpening
		' The main-menu copy gets its own items, built by a separate call.
		Me.mnuSRSAntenna.DropDownItems.Clear()
		Me.mnuSRSAntenna.DropDownItems.AddRange(BuildAntennaMenuItems.ToArray)
	End Sub
#End Region

End Class

#End Region

#Region "UCS Network"
Partial Public Class ctrlOutputTree
	''' <summary>
	''' Unlike the other sections, this one has no target window. It passes only the criteria, in a
	''' CriteriaEventArgs, and only when the data-source check passes.
	''' </summary>
	Private Sub toolUCS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolUCSNetwork.Click
		If objDataSource.Exists(Me.ParentForm, True) Then
			Me.OnUCSDataSummary(New CriteriaEventArgs(CriteriaFromTreeNode(Me.tree.SelectedNode)))
		End If
	End Sub

	Private Sub mnuUCSDataSummary_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUCSDataSummary.Click
		' Reuses the toolbar handler. toolUCS_Click reads neither sender nor e, so passing
		' toolUCSNetwork and Nothing gives the same result as a toolbar click.
		toolUCS_Click(Me.toolUCSNetwork, Nothing)
	End Sub
End Class
#End Region
