' Edits the parameters of an earth-station antenna whose pattern comes from the APL pattern
' library, working on a copy held in Data. Initialize first checks that the APL library link and
' the reference antenna-type table are both present. If either is missing, it shows a
' compatibility message instead of the editor; otherwise it fills the pattern dropdown and calls
' DisplayData. DisplayData pushes Data into the controls, which fires the change handlers; these
' write parsed values back into Data but stay silent while blnInitializing is True. Once
' DisplayData has finished, each later edit raises DataChanged so the host can read Data.
Option Explicit On

Imports System.Windows.Forms

Public Class ctrlAntenna_EarthStation_APL

  ''' <summary>
  ''' The working copy that the handlers update in place; the host reads it after DataChanged.
  ''' </summary>
  Public Data As New Antenna_EarthStation.APL

  Public Event DataChanged As EventHandler

  ''' <summary>
  ''' True until DisplayData finishes. It stops the handlers from raising DataChanged for the values
  ''' DisplayData itself writes into the controls.
  ''' </summary>
  Private blnInitializing As Boolean = True
  Private IsInitialized As Boolean = False

#Region "Form Management"

  ''' <summary>
  ''' Runs only while IsInitialized is False. If a link check fails, it returns before DisplayData,
  ''' so blnInitializing stays True and later edits raise no DataChanged.
  ''' </summary>
  Sub Initialize(ByVal _data As Antenna_EarthStation.APL)

    If Not IsInitialized Then
      ' Data is replaced by the clone, so edits go to the clone rather than to the object the
      ' caller passed in.
      Data = _data.Clone()

      ' Panel1 holds the compatibility message and Panel2 holds the editor; exactly one of them
      ' stays visible.
      If Main.ITU_APL Is Nothing And Main.ITU_REFDB_ANT_TYPE Is Nothing Then
        lblCompatibility.Text =
            "Link to both the ITU APL software and ITU Space Reference database is missing, or not functioning correctly. In order to use an APL Antenna you need to ensure these are working correctly."
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
        Return
      ElseIf Main.ITU_APL Is Nothing Then
        lblCompatibility.Text =
            "Link to the ITU APL software software is missing, or not functioning correctly. In order to use an APL Antenna you need to ensure this is working correctly."
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
        Return
      ElseIf Main.ITU_REFDB_ANT_TYPE Is Nothing Then
        lblCompatibility.Text =
            "Link to the ITU Space Reference database is missing, or not functioning correctly. In order to use an APL Antenna you need to ensure this is working correctly."
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
        Return
      Else
        ' Both links are present, so the editor is shown and the dropdown can be filled.
        splitCompatibility.Panel2Collapsed = False
        splitCompatibility.Panel1Collapsed = True
      End If

      'Load the list of antenna patterns
      cmbType.Items.Clear()

      ' Names of the patterns the library offers for earth stations; a database row is listed only
      ' if its apl_name appears here.
      Dim lstAll As List(Of String) = Main.ITU_APL.GetPatternList(ITUAPI.APL.enumPatternType.Earth, Nothing)

      Dim lstEarth As New List(Of Integer)
      ' Each matching row adds its pattern_id, so two rows with the same id would add it twice.
      ' The library's own pattern type is checked again, and both Earth and Any patterns are
      ' accepted.
      For Each r As DataRow In Main.ITU_REFDB_ANT_TYPE.DT.Rows
        Dim strName As String = r.Field(Of String)("apl_name")
        If lstAll.Contains(strName) Then
          Dim pp As ITUAPI.APL.sPatternProperties = Main.ITU_APL.GetPatternProperties(strName, Nothing)
          If pp.PatternType = ITUAPI.APL.enumPatternType.Earth OrElse pp.PatternType = ITUAPI.APL.enumPatternType.Any Then
            lstEarth.Add(r.Field(Of Integer)("pattern_id"))
          End If
        End If
      Next

      'sort the list of patterns
      lstEarth.Sort()

      'add the available code numbers to the dropdown list
      For Each i As Integer In lstEarth
        ' Items are boxed Integers; cmbType_SelectedIndexChanged relies on this with its TypeOf
        ' check.
        cmbType.Items.Add(i)
      Next

      'display the existing values
      DisplayData()
    End If

  End Sub

  Protected Overridable Sub OnDataChanged()
    RaiseEvent DataChanged(Me, EventArgs.Empty)
  End Sub

  ''' <summary>
  ''' Setting each Text fires its TextChanged handler, which parses the text back into Data without
  ''' notifying. An empty Nullable is shown as an empty box.
  ''' </summary>
  Private Sub DisplayData()

    'Display the current values
    If Data.sngGainMax.HasValue Then
      txtGain.Text = Data.sngGainMax.Value.ToString
    Else
      txtGain.Text = ""
    End If
    If Data.sngBeamWidth.HasValue Then
      txtBeamwidth.Text = Data.sngBeamWidth.Value.ToString
    Else
      txtBeamwidth.Text = ""
    End If
    If Data.sngDiameter.HasValue Then
      txtDiameter.Text = Data.sngDiameter.Value.ToString
    Else
      txtDiameter.Text = ""
    End If
    If Data.sngEfficiency.HasValue Then
      ' Efficiency is stored as a fraction and shown as a percentage, e.g. 0.65 is shown as 65.
      txtEfficiency.Text = (Data.sngEfficiency.Value * 100.0!).ToString
    Else
      txtEfficiency.Text = ""
    End If

    'Find the current item in the combobox
    For Each x In cmbType.Items
      ' Val turns the boxed item into a number for the comparison. If no item matches, the
      ' selection is left unchanged. Setting SelectedItem fires cmbType_SelectedIndexChanged while
      ' blnInitializing is still True.
      If Data.intCode = Val(x) Then
        cmbType.SelectedItem = x
        Exit For
      End If
    Next

    'now finished initializing
    blnInitializing = False
    ' One notification after the whole display has been loaded, in place of one per control.
    OnDataChanged()
  End Sub

  ''' <summary>
  ''' Empty text clears the value. A value that does not parse or is out of range only sets an error
  ''' and leaves the previous value in Data. DataChanged is raised in every case once initialization
  ''' is over.
  ''' </summary>
  Private Sub txtGain_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGain.TextChanged
    Dim sng As Single

    'Make sure that a number is entered
    err.SetError(txtGain, "")
    If txtGain.Text = "" Then
      Data.sngGainMax = Nothing
    ElseIf Single.TryParse(txtGain.Text, sng) Then
      If sng >= 0.0! AndAlso sng <= 700.0! Then
        Data.sngGainMax = sng
      Else
        err.SetError(txtGain, "Gain must be set to a value between 0 and 700 dBi.")
      End If
    Else
      err.SetError(txtGain, "Unable to convert string into value.")
    End If

    If Not blnInitializing Then
      OnDataChanged()
    End If
  End Sub

  Private Sub txtBeamwidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBeamwidth.TextChanged
    Dim sng As Single

    'Make sure that a number is entered
    err.SetError(txtBeamwidth, "")
    If txtBeamwidth.Text = "" Then
      Data.sngBeamWidth = Nothing
    ElseIf Single.TryParse(txtBeamwidth.Text, sng) Then
      ' The lower bound keeps the beamwidth strictly positive.
      If sng >= 0.001 AndAlso sng <= 180.0! Then
        Data.sngBeamWidth = sng
      Else
        err.SetError(txtBeamwidth,
                     "Beamwidth must be set to a value between 0.001 and 180 degrees.")
      End If
    Else
      err.SetError(txtBeamwidth, "Unable to convert string into value.")
    End If

    If Not blnInitializing Then
      OnDataChanged()
    End If
  End Sub

  Private Sub txtDiameter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDiameter.TextChanged
    Dim sng As Single

    'Make sure that a number is entered
    err.SetError(txtDiameter, "")
    If txtDiameter.Text = "" Then
      Data.sngDiameter = Nothing
    ElseIf Single.TryParse(txtDiameter.Text, sng) Then
      If sng >= 0.01 AndAlso sng <= 100.0! Then
        Data.sngDiameter = sng
      Else
        err.SetError(txtDiameter,
                     "Diameter must be set to a value between 0.01 and 100 metres.")
      End If
    Else
      err.SetError(txtDiameter, "Unable to convert string into value.")
    End If

    If Not blnInitializing Then
      OnDataChanged()
    End If
  End Sub

  ''' <summary>
  ''' The text is a percentage and is stored divided by 100, e.g. 65 becomes 0.65. Zero is rejected
  ''' because the lower bound is exclusive.
  ''' </summary>
  Private Sub txtEfficiency_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEfficiency.TextChanged
    Dim sng As Single

    'Make sure that a number is entered
    err.SetError(txtEfficiency, "")
    If txtEfficiency.Text = "" Then
      Data.sngEfficiency = Nothing
    ElseIf Single.TryParse(txtEfficiency.Text, sng) Then
      If sng > 0.0! AndAlso sng <= 100.0! Then
        Data.sngEfficiency = sng / 100.0!
      Else
        err.SetError(txtEfficiency,
                     "Efficiency must be set to a value between 0% and 100%.")
      End If
    Else
      err.SetError(txtEfficiency, "Unable to convert string into value.")
    End If

    If Not blnInitializing Then
      OnDataChanged()
    End If
  End Sub

  Private Sub cmbType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
    ' A null or non-Integer selection leaves Data and every label untouched.
    If TypeOf (cmbType.SelectedItem) Is Integer Then
      'e.g. if the value is null
      Data.intCode = CType(cmbType.SelectedItem, Integer)

      'display the properties of the selected filter
      Dim prop As ITUAPI.APL.sPatternProperties = Data.GetPatternProperties()

      'get the name from the database
      Dim row As Dictionary(Of String, Object) = Main.ITU_REFDB_ANT_TYPE.LookupFromKey("pattern_id", Data.intCode)
      ' Looks up the database row for the selected pattern_id and shows its pattern name.
      lblName.Text = row("pattern").ToString

      'and also the emission standard
      If row("f_sub_type") Is Nothing Then
        lblType.Text = "-"
      Else
        ' Maps the single-letter sub-type code to a label; an empty code shows "-" and any other
        ' letter shows "Unknown".
        Select Case row("f_sub_type").ToString
          Case ""
            lblType.Text = "-"
          Case "B"
            lblType.Text = "BSS Plan"
          Case "C"
            lblType.Text = "Composite"
          Case "F"
            lblType.Text = "FSS Plan"
          Case "O"
            lblType.Text = "Obsolete"
          Case "W"
            lblType.Text = "Withdrawn"
          Case Else
            lblType.Text = "Unknown"
        End Select
      End If

      'get the direction from the database
      If row("emi_rcp") Is Nothing Then
        lblDirection.Text = "-"
      Else
        ' E maps to Downlink and R maps to Uplink.
        Select Case row("emi_rcp").ToString
          Case ""
            lblDirection.Text = "-"
          Case "E"
            lblDirection.Text = "Downlink"
          Case "R"
            lblDirection.Text = "Uplink"
          Case Else
            lblDirection.Text = "Unknown"
        End Select
      End If

      'get the list of non-standard parameters from the database
      If row("coefa") Is Nothing Then
        lblCoefA.Text = "-"
      Else
        lblCoefA.Text = row("coefa").ToString
      End If
      If row("coefb") Is Nothing Then
        lblCoefB.Text = "-"
      Else
        lblCoefB.Text = row("coefb").ToString
      End If
      If row("coefc") Is Nothing Then
        lblCoefC.Text = "-"
      Else
        lblCoefC.Text = row("coefc").ToString
      End If
      If row("coefd") Is Nothing Then
        lblCoefD.Text = "-"
      Else
        lblCoefD.Text = row("coefd").ToString
      End If
      If row("phi1") Is Nothing Then
        lblPhi1.Text = "-"
      Else
        lblPhi1.Text = row("phi1").ToString
      End If

      'also show detailed information from the itu apl
      lblAPLName.Text = prop.Name
      ' Joins the three version parts with dots, e.g. parts 1, 2 and 3 show as 1.2.3.
      lblVersion.Text = CStr(prop.VersionMajor) & "." & CStr(prop.VersionMinor) & "." & CStr(prop.VersionRevision)
      If prop.RevisionDate.HasValue Then
        lblRevisionDate.Text = prop.RevisionDate.Value.ToLongDateString
      Else
        lblRevisionDate.Text = "(none)"
      End If
      lblDescription.Text = prop.Description

      'also disable parameters not needed by this antenna type
      Dim blnGain As Boolean, blnDiameter As Boolean, blnOther As Boolean, blnEfficiency As Boolean, blnBeamwidth As Boolean
      ' DataNeeded fills the flags for the selected pattern. The Enabled settings below follow
      ' them, so inputs a pattern does not use are greyed out but keep their values in Data.
      Data.DataNeeded(blnGain, blnDiameter, blnOther, blnEfficiency, blnBeamwidth)
      lblGain.Enabled = blnGain
      txtGain.Enabled = blnGain
      lblGainUnit.Enabled = blnGain
      lblDiameter.Enabled = blnDiameter
      txtDiameter.Enabled = blnDiameter
      lblDiameterUnit.Enabled = blnDiameter
      lblEfficiency.Enabled = blnEfficiency
      txtEfficiency.Enabled = blnEfficiency
      lblEfficiencyUnit.Enabled = blnEfficiency
      lblBeamWidth.Enabled = blnBeamwidth
      txtBeamwidth.Enabled = blnBeamwidth
      lblBeamwidthUnit.Enabled = blnBeamwidth

      'notify attached dialog that change has been made
      If Not blnInitializing Then
        ' Skipped while DisplayData is selecting the initial pattern; DisplayData raises
        ' DataChanged itself when it finishes.
        OnDataChanged()
      End If
    End If

  End Sub

#End Region

  Private Sub btnOpenAPL_Click(sender As Object, e As EventArgs) Handles btnOpenAPL.Click
    Main.OpenFile("https://www.itu.int/en/ITU-R/software/Pages/ant-pattern.aspx")
  End Sub

  ''' <summary>
  ''' Detects the library modules again and then repeats Initialize, so the link checks run again
  ''' after the user has fixed the setup. Data is passed in as the source, so Initialize clones the
  ''' current copy.
  ''' </summary>
  Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
    If Not IsInitialized Then
      'detect the ITU modules
      Dim strAPL As String = ""
      Dim strGIMS As String = ""
      Dim strSHAPEDBEAM As String = ""
      Dim strIDWM As String = ""

      Initialisation.Initialisation.ITUModules(strAPL, strGIMS, strSHAPEDBEAM, strIDWM)

      'initialise
      Initialize(Data)
    End If
  End Sub
End Class
