' Drives the downlink Appendix 8 form's earth-station location menu and its victim and interferer
' property-grid reset menus, and defines the data the form edits. InitObject keeps a working
' InputDataHolder and a clone taken when it is built, plus display flags. InputDataHolder holds
' the victim grid data, service area, test points and ES location, and the interferer grid data,
' contour and frequency overlap; it is built either with defaults or from a ResultCaseI_Downlink.
' Each reset handler clones currentData before changing it, so the undo entry holds the earlier
' state, then refreshes the grid and toolbar, and the results and map when the item needs them.
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.Coordination.Data
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.ServiceArea_SpaceStation
Imports ZendaDor.Coordination
Imports CommonRoutines = ZendaDor.Coordination.Data.CommonRoutines
Imports System.ComponentModel
Imports System.Drawing

Partial Class frmAppendix8_Downlink
    Inherits ZendaDor.frmDock

    ''' <summary>
    ''' Runs each time the drop-down opens, so menu states follow the current data without any other
    ''' code refreshing them.
    ''' </summary>
    Private Sub toolFindESLocation_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles toolFindESLocation.DropDownOpening
        Dim blnNeedTP As Boolean = NeedVictimTestPoints(objInit.currentData)
        ' Test points count as present only when the list exists and holds at least one entry; an
        ' empty list disables the test-point items.
        Dim blnHasTP As Boolean = objInit.currentData.vTP IsNot Nothing AndAlso objInit.currentData.vTP.Data IsNot Nothing AndAlso objInit.currentData.vTP.Data.Count > 0
        Dim blnHasSA As Boolean = objInit.currentData.vSA IsNot Nothing AndAlso objInit.currentData.vSA.SA() IsNot Nothing

        ' Both service-area items need the holder and its SA() result to be non-Nothing.
        mnuBestCaseESLocation.Enabled = blnHasSA
        mnuWorstCaseESLocation.Enabled = blnHasSA
        ' Visibility follows whether test points are needed and enabling follows whether any
        ' exist, so a test-point item can appear greyed out.
        mnuBestCaseESLocationTP.Visible = blnNeedTP
        mnuWorstCaseESLocationTP.Visible = blnNeedTP
        mnuBestCaseESLocationTP.Enabled = blnHasTP
        mnuWorstCaseESLocationTP.Enabled = blnHasTP
    End Sub

    Private Sub mnuVictimReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuVictimReset.Click
        ' The name and parent name are read before ResetValue runs, so the later FreqData check
        ' sees the item as it was when selected.
        Dim item As GridItem = pgInputVictim.SelectedGridItem
        Dim strName As String = item.PropertyDescriptor.Name
        Dim strParent As String = ""
        If item.Parent IsNot Nothing AndAlso item.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = item.Parent.PropertyDescriptor.Name
        End If

        ' The snapshot must be taken before ResetValue; taken afterwards, undo would restore the
        ' already-reset value.
        prevData = objInit.currentData.Clone()
        Dim strUndo As String = objInit.currentData.vData.UndoLabel(item, "Reset")
        ' An empty label adds no undo entry, although the snapshot is still taken.
        If strUndo <> "" Then
            objInit.AddUndoOperation(strUndo, prevData)
        End If

        objInit.currentData.vData.ResetValue(item)
        ' Only the top-level FreqData property redraws the frequency plot; a nested property with
        ' the same name under another parent does not.
        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputVictim.Refresh()
        UpdateToolbar()
        ' Results and map are recomputed only for items that RequiresUpdate flags, which spares a
        ' full recalculation for items such as notes.
        If objInit.currentData.vData.RequiresUpdate(item) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    Private Sub contextVictim_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles contextVictim.Opening
        Dim item As GridItem = pgInputVictim.SelectedGridItem
        ' Reset is offered only when ShouldSerializeValue returns False for the item; this class's
        ' own ShouldSerializeX members return True when a value equals its default.
        mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(item)
        If mnuVictimReset.Enabled Then
            Dim strValue As String = objInit.currentData.vData.ResetValueString(item)
            ' An empty restore value is shown as "(none)" so the caption never reads as an empty
            ' pair of quotes.
            If strValue = "" Then
                strValue = "(none)"
            End If
            mnuVictimReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuVictimReset.Text = "Reset"
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as the victim reset (snapshot, optional undo entry, reset, FreqData plot
    ''' redraw, refresh), applied to the interferer grid and iData.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuInterfererReset.Click
        Dim item As GridItem = pgInputInterferer.SelectedGridItem
        Dim strName As String = item.PropertyDescriptor.Name
        Dim strParent As String = ""
        If item.Parent IsNot Nothing AndAlso item.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = item.Parent.PropertyDescriptor.Name
        End If

        prevData = objInit.currentData.Clone()
        Dim strUndo As String = objInit.currentData.iData.UndoLabel(item, "Reset")
        If strUndo <> "" Then
            objInit.AddUndoOperation(strUndo, prevData)
        End If

        objInit.currentData.iData.ResetValue(item)
        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputInterferer.Refresh()
        UpdateToolbar()
        If objInit.currentData.iData.RequiresUpdate(item) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the victim context menu, using iData and the interferer reset item.
    ''' </summary>
    Private Sub contextInterferer_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles contextInterferer.Opening
        Dim item As GridItem = pgInputInterferer.SelectedGridItem
        mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(item)
        If mnuInterfererReset.Enabled Then
            Dim strValue As String = objInit.currentData.iData.ResetValueString(item)
            If strValue = "" Then
                strValue = "(none)"
            End If
            mnuInterfererReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuInterfererReset.Text = "Reset"
        End If
    End Sub

#Region "Inner Classes"

    ''' <summary>
    ''' Per-form state: the editable data, a reference copy of it, and which panes are shown;
    ''' Dispose releases both data holders.
    ''' </summary>
    <Serializable()> _
    Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable

        ''' <summary>
        ''' Clone of currentData taken at construction, so later edits to currentData do not change
        ''' it.
        ''' </summary>
        Public origData As InputDataHolder
        Public currentData As InputDataHolder

        ''' <summary>
        ''' Pane visibility flags; input, result, beam and frequency start shown, while the map and
        ''' its automatic update start off.
        ''' </summary>
        Public blnShowInput As Boolean = True
        Public blnShowResult As Boolean = True
        Public blnShowBeam As Boolean = True
        Public blnShowFreq As Boolean = True
        Public blnShowMap As Boolean = False
        Public blnMapAutoUpdate As Boolean = False

        ''' <summary>
        ''' Saved state of the beam data viewer control, kept with the other view settings.
        ''' </summary>
        Public cBeamData As ctrlBeamDataViewer.SaveData

        Public Sub New()
            currentData = New InputDataHolder()
            origData = currentData.Clone()
        End Sub

        Public Sub New(ByVal obj As ResultCaseI_Downlink)
            currentData = New InputDataHolder(obj)
            origData = currentData.Clone()
        End Sub

        ''' <summary>
        ''' Stores the given holder itself as currentData, so later edits change the caller's
        ''' object, and keeps a clone of it in origData.
        ''' </summary>
        Public Sub New(ByVal obj As InputDataHolder)
            currentData = obj
            origData = obj.Clone()
        End Sub

#Region "IDisposable Support"
        ' To detect redundant calls
        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The guard makes repeated Dispose calls do nothing after the first.
            If Not Me.disposedValue Then
                If disposing Then
                    origData.Dispose()
                    currentData.Dispose()
                End If

            End If
            ' Set even when disposing is False, so a later Dispose(True) will not dispose the two
            ' holders.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose method of interface IDisposable
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class

    ''' <summary>
    ''' Everything a downlink calculation needs from the form. ToVData and ToIData turn the grid
    ''' wrappers back into linked data objects.
    ''' </summary>
    <Serializable()> _
    Public Class InputDataHolder
        Implements ICloneable
        Implements IDisposable

        Public vData As frmAppendix8_Downlink.gInputDataVictim
        ''' <summary>
        ''' Victim service area, test points and ES location; vES stays Nothing when a result case
        ''' has no ES location.
        ''' </summary>
        Public vSA As bServiceAreaData = Nothing
        Public vTP As bEarthStationList = Nothing
        Public vES As bEarthStationData = Nothing

        Public iData As frmAppendix8_Downlink.gInputDataInterferer
        Public iCO As bContourData = Nothing

        ''' <summary>
        ''' Frequency ranges for the assignment overlap; the default constructor sets all three to
        ''' 3400 to 4200 MHz.
        ''' </summary>
        Public assData As AssignmentOverlapData = Nothing

        Public blnUsePolarisation As Boolean = False
        Public AssumptionUseESInterpolation As Boolean = True

        Public Sub New()
            ' Passed where the result-case constructor passes an orbital position, so default
            ' objects sit at position 0.
            Dim dblDefault As Single = 0

            vData = New frmAppendix8_Downlink.gInputDataVictim()

            ' Placeholder service area named "SA" with number "1", the same labels the result-case
            ' constructor uses when no service area is found.
            vSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(dblDefault, "SA", "1", True), dblDefault, "SA", "1", True)
            vTP = New bEarthStationList("Victim Test Points", New cGroupData(), dblDefault)
            ' Default ES location at point (0, 0) with the specific earth-station type and the
            ' antenna icons.
            vES = New bEarthStationData("ES Location", New PointF(dblDefault, 0.0), bEarthStationData.typES.Specific, dblDefault)
            vES.image = My.Resources.es_antenna
            vES.selectedImage = My.Resources.es_antenna_large

            dblDefault = 0

            iData = New frmAppendix8_Downlink.gInputDataInterferer()

            iCO = New bContourData(New Antenna_SpaceStation.Simple(dblDefault, 0.0, True), dblDefault, True)

            assData = New AssignmentOverlapData(New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz), New Frequency("3400", "4200", Frequency.enumType.MHz))

            ' Polarisation use comes from the application options here, but from the result case
            ' in the other constructor.
            blnUsePolarisation = Options.Options.AnalysisAP8UsePolarisation
        End Sub

        Public Sub New(ByVal obj As ResultCaseI_Downlink)
            vData = New frmAppendix8_Downlink.gInputDataVictim(obj)

            ' Walks from the earth station to its group, beam and notice; the orbital position is
            ' read from the notice.
            Dim dblVictimOrbitalPosition As Single = obj.vES.Parent.Parent.Parent.OrbitalPosition

            Dim vCCData As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            ' With no SA number, or (in the Else branch) no matching diagram, the service area
            ' gets Nothing as its diagram and the placeholder labels "SA" and "1".
            If obj.vES.Parent.SANumber Is Nothing Then
                vSA = New bServiceAreaData(vCCData, dblVictimOrbitalPosition, "SA", "1", True)
            Else
                ' The lookup searches the victim beam's diagrams; when a match is found, its name
                ' and number label the service area.
                vCCData = obj.vES.Parent.Parent.Diagrams.FindSA(obj.vES.Parent.SANumber, True)
                If vCCData Is Nothing Then
                    vSA = New bServiceAreaData(vCCData, dblVictimOrbitalPosition, "SA", "1", True)
                Else
                    vSA = New bServiceAreaData(vCCData, dblVictimOrbitalPosition, vCCData.SAName, vCCData.SANumber, True)
                End If
            End If
            vTP = New bEarthStationList("Victim Test Points", obj.vES.Parent, dblVictimOrbitalPosition)
            ' Without a victim ES location, vES is never assigned and stays Nothing.
            If obj.vESLocation IsNot Nothing Then
                vES = New bEarthStationData("Victim ES Location", obj.vESLocation, bEarthStationData.typES.Specific, dblVictimOrbitalPosition)
                vES.image = My.Resources.es_antenna
                vES.selectedImage = My.Resources.es_antenna_large
            End If

            iData = New frmAppendix8_Downlink.gInputDataInterferer(obj)

            ' The interferer position comes from the notice three Parent steps up from the
            ' emission.
            Dim dblInterfererOrbitalPosition As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition
            ' The contour uses the interferer beam's co-polar antenna diagram.
            Dim objICOAntenna As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.iEmiss.Parent.Parent.Diagrams.antennaCO
            iCO = New bContourData(objICOAntenna, dblInterfererOrbitalPosition, True)

            ' Stores the result case's frequency object itself rather than a clone, so both refer
            ' to the same object until Clone copies it.
            assData = obj.freq

            blnUsePolarisation = obj.blnUsePolarisation
            AssumptionUseESInterpolation = obj.AssumptionUseESInterpolation
        End Sub

        ''' <summary>
        ''' Converts the four victim grid wrappers into data objects and returns them through the
        ''' ByRef parameters.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As cNoticeData, ByRef vBeam As cBeamData, ByRef vGroup As cGroupData, ByRef vES As cAssociatedEarthStationData)
            vNotice = vData.Notice.ToNoticeData()
            vBeam = vData.Beam.ToBeamData()
            vGroup = vData.Group.ToGroupData()
            vES = vData.ES.ToAssociatedEarthStationData()

            'insert required links between parents and children
            vNotice.AddBeam(vBeam)
            ' Links notice to beam, beam to group and group to earth station, matching the notice,
            ' beam and group chain the constructor walks through Parent.
            vBeam.AddGroup(vGroup)
            vGroup.AddAssociatedEarthStation(vES)
        End Sub

        ''' <summary>
        ''' Interferer counterpart of ToVData; the chain ends in an emission instead of an
        ''' associated earth station.
        ''' </summary>
        Public Sub ToIData(ByRef iNotice As cNoticeData, ByRef iBeam As cBeamData, ByRef iGroup As cGroupData, ByRef iEmiss As cEmissionData)
            iNotice = iData.Notice.ToNoticeData()
            iBeam = iData.Beam.ToBeamData()
            iGroup = iData.Group.ToGroupData()
            iEmiss = iData.Emiss.ToEmissionData()

            'insert required links between parents and children
            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
        End Sub

#Region "ClassCloner"
        ''' <summary>
        ''' Starts from New InputDataHolder(), so a field that is Nothing here keeps the
        ''' constructor's default in the copy instead of becoming Nothing. The ES location is the
        ''' exception: a holder built without an ES location gives a copy without one.
        ''' </summary>
        Public Function Clone() As InputDataHolder
            Dim obj As New InputDataHolder()
            With obj
                If vData IsNot Nothing Then
                    .vData = vData.Clone()
                End If
                If vSA IsNot Nothing Then
                    ' The new holder's default parts are disposed before being replaced, so the
                    ' placeholder objects are not left undisposed.
                    .vSA.Dispose()
                    .vSA = vSA.Clone()
                End If
                If vTP IsNot Nothing Then
                    .vTP.Dispose()
                    .vTP = vTP.Clone()
                End If
                ' vES is always cleared first, so a source without an ES location yields a copy
                ' without one.
                .vES.Dispose()
                .vES = Nothing
                If vES IsNot Nothing Then
                    .vES = vES.Clone()
                End If

                If iData IsNot Nothing Then
                    .iData = iData.Clone()
                End If
                If iCO IsNot Nothing Then
                    .iCO.Dispose()
                    .iCO = iCO.Clone()
                End If

                ' Unlike the constructor, Clone copies the overlap data, so the copy does not
                ' share it with the source.
                If assData IsNot Nothing Then
                    .assData = assData.Clone()
                End If

                .blnUsePolarisation = blnUsePolarisation
                .AssumptionUseESInterpolation = AssumptionUseESInterpolation
            End With
            Return obj
        End Function

        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function
#End Region

#Region "IDisposable Support"
        ' To detect redundant calls
        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Only the service area, test points, ES location and contour are disposed;
                    ' the grid data and overlap data are left alone.
                    If vSA IsNot Nothing Then
                        vSA.Dispose()
                    End If
                    If vTP IsNot Nothing Then
                        vTP.Dispose()
                    End If
                    If vES IsNot Nothing Then
                        vES.Dispose()
                    End If

                    If iCO IsNot Nothing Then
                        iCO.Dispose()
                    End If

                End If

            End If
            ' Marked disposed after the first call, whichever disposing value it had.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose method of interface IDisposable
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class

    <Serializable()> _
    Partial Public Class gInputDataVictim
        Implements Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Kept out of serialization so subscribed handlers are not written with the data.
        ''' </summary>
        <NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' The expandable converter lets the property grid open each parameter group in place.
        ''' </summary>
        <Category("Victim Data"), _
        DisplayName("Network Parameters"), _
        Description("Victim Network Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice As gNoticeData
        <Category("Victim Data"), _
        DisplayName("Beam Parameters"), _
        Description("Victim Beam Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam As gBeamData
        <Category("Victim Data"), _
        DisplayName("Group Parameters"), _
        Description("Group Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group As gGroupData
        <Category("Victim Data"), _
        DisplayName("Associated Earth Station Parameters"), _
        Description("Associated Earth Station Parameters."), _
        TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property ES As gAssociatedEarthStationData

        <Category("Victim Data"), _
        DisplayName("Frequency Range"), _
        System.ComponentModel.Description("Frequency data."), _
        Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        TypeConverterAttribute(GetType(FrequencyConverter))> _
        Public Property FreqData As Frequencies

        <System.NonSerializedAttribute()> _
        Private FreqData_Default As Frequencies
        ''' <summary>
        ''' Returns True when the current ranges equal the default ranges.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return FreqData.Equals(FreqData_Default)
        End Function
        Private Sub ResetFreqData()
            ' Rebuilds from the default's range list instead of assigning FreqData_Default itself,
            ' so later edits to FreqData cannot reach the default object.
            FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            ' Any value that is not a Frequencies object is rejected with a message and leaves
            ' FreqData unchanged.
            If TypeOf (objValue) Is Frequencies Then
                Return True
            Else
                Main.MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

        <Category("Victim Data"), _
        DisplayName("Analysis Frequency"), _
        System.ComponentModel.Description("Frequency data.")> _
        Public Property Freq As String
        <System.NonSerializedAttribute()> _
        Private Freq_Default As Nullable(Of Single)
        Private Function ShouldSerializeFreq() As Boolean
            ' Compares the displayed text with the default printed as text, so "3800" matches a
            ' default of 3800.
            Return (Freq = Freq_Default.ToString())
        End Function
        Private Sub ResetFreq()
            ' Clears any stored expression and restores the numeric value, keeping the text,
            ' expression and number consistent.
            Freq = Freq_Default.ToString()
            Freq_Maths = ""
            Freq_Value = Freq_Default
        End Sub
        <System.NonSerializedAttribute()> _
        Private Freq_Maths As String
        ''' <summary>
        ''' Numeric form of Freq, kept beside the text; Freq_Maths keeps the expression text when
        ''' one was entered.
        ''' </summary>
        Public Freq_Value As Nullable(Of Single)
        Private Function ValidateUpdateFreq(ByVal objValue As Object) As Boolean
            ' Empty input is accepted and leaves the frequency unset (Freq_Value = Nothing) rather
            ' than being rejected.
            If objValue Is Nothing OrElse objValue.ToString() = "" Then
                Freq_Maths = ""
                Freq_Value = Nothing
            Else
                Dim strFreq As String = objValue.ToString()
                ' An expression is evaluated and its result narrowed to Single; the expression
                ' text is kept so it can be shown again.
                If CommonRoutines.IsMathsExpression(strFreq) = True Then
                    Dim fMaths As Nullable(Of Double) = CommonRoutines.MathsParse(strFreq)
                    If fMaths IsNot Nothing Then
                        Freq_Maths = strFreq
                        Freq_Value = CSng(fMaths)
                    Else
                        Main.MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Frequency.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    Dim f As Single
                    ' Plain numbers are parsed with the current culture; for example "3800" gives
                    ' Freq_Value 3800 and an empty Freq_Maths.
                    If Single.TryParse(strFreq, f) = True Then
                        Freq_Maths = ""
                        Freq_Value = f
                    Else
                        Main.MessageBox(Nothing, "frmAppendix8_Downlink.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                End If
            End If
            ' Reached only when parsing succeeded or the input was empty; the failure branches
            ' return False and leave Freq_Value and Freq_Maths as they were.
            Return True
        End Function

        <Category("Victim Data"), _
        DisplayName("Note"), _
        System.ComponentModel.Description("Note - provides a place to create notes associated with this data."), _
        TypeConverter(GetType(NoteConverter)), _
        Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property Note As String
        <System.NonSerializedAttribute()> _
        Private Note_Default As String
        Private Function ShouldSerializeNote() As Boolean
            Return (Note = Note_Default)
        End Function
        Private Sub ResetNote()
            Note = Note_Default
        End Sub
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            ' Notes take any text, so validation never rejects one.
            Return True
        End Function

        Public Sub New()
            Notice = New gNoticeData(New cNoticeData())
            Beam = New gBeamData(New cBeamData())
            Group = New gGroupData(New cGroupData())

            ES = New gAssociatedEarthStationData(New cAssociatedEarthStationData())

            ' A single 3400 to 4200 MHz range; the default is a separate clone, so edits to
            ' FreqData do not change it.
            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            FreqData_Default = FreqData.Clone()

            ' 3800 is the midpoint of the 3400 to 4200 MHz default range, and it serves as both
            ' the default and the starting value.
            Freq_Default = 3800
            Freq_Value = 3800
            Freq = Freq_Value.ToString()
        End Sub

        Public Sub New(ByVal obj As ResultCaseI_Downlink)
            Dim vNotice As cNoticeData = obj.vES.Parent.Parent.Parent.Clone()
            Dim vBeam As cBeamData = obj.vES.Parent.Parent.Clone()
            ' Only the cloned beam loses its diagrams, so the victim beam wrapper is built without
            ' them while the result case's beam keeps its own.
            vBeam.Diagrams = Nothing
            Dim vGroup As cGroupData = obj.vES.Parent.Clone()
            Dim vES As cAssociatedEarthStationData = obj.vES.Clone()

            Notice = New gNoticeData(vNotice)
            Beam = New gBeamData(vBeam)
            Group = New gGroupData(vGroup)
            ES = New gAssociatedEarthStationData(vES)

            ' Two separate clones, so editing FreqData leaves FreqData_Default as loaded from the
            ' group.
            FreqData = vGroup.Freq.Clone()
            FreqData_Default = vGroup.Freq.Clone()

            ' The analysis frequency starts at the assigned overlap frequency in MHz, narrowed to
            ' Single.
            Freq_Default = CSng(obj.freq.overlap.Assigned(Frequency.enumType.MHz))
            Freq_Value = CSng(obj.freq.overlap.Assigned(Frequency.enumType.MHz))
            Freq = Freq_Value.ToString()
        End Sub

        Public Sub HideFieldsNotNeeded()
            ' Turns off grid rows for these fields: notice type, beam direction, diagrams, gain
            ' and steerability, group noise, SA number and polarisation angle, and ES type,
            ' location and reference situation.
            Notice.showNoticeType = False

            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showGain = False
            Beam.showIsSteerable = False

            Group.showNoise = False
            Group.showSANumber = False
            Group.showPolarisationAngle = False

            ES.showESType = False
            ES.showLocation = False
            ES.showRefSitSE = False
        End Sub

        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim list As New Dictionary(Of String, String)

            'notice variables
            For Each kvp In Notice.ReportVariables("V")
                ' Sections are merged in the order notice, beam, group, earth station; when two
                ' share a key, the first one added is kept.
                If (list.ContainsKey(kvp.Key) = False) Then
                    list.Add(kvp.Key, kvp.Value)
                End If
            Next

            'beam variables
            For Each kvp In Beam.ReportVariables("V")
                If (list.ContainsKey(kvp.Key) = False) Then
                    list.Add(kvp.Key, kvp.Value)
                End If
            Next

            'group variables
            For Each kvp In Group.ReportVariables("V")
                If (list.ContainsKey(kvp.Key) = False) Then
                    list.Add(kvp.Key, kvp.Value)
                End If
            Next

            'es variables
            For Each kvp In ES.ReportVariables("V")
                If (list.ContainsKey(kvp.Key) = False) Then
                    list.Add(kvp.Key, kvp.Value)
                End If
            Next

            ' Every key is taken from sub-objects called with the "V" argument.
            Return list
        End Function

#Region "ClassCloning"
        Public Function Clone() As gInputDataVictim
            ' Starts from a default instance and then overwrites every property, so the copy's
            ' starting values are replaced.
            Dim obj As New gInputDataVictim()
            With obj
                .Notice = Notice.Clone()
                .Beam = Beam.Clone()
                .Group = Group.Clone()
                .ES = ES.Clone()

                ' Rebuilt from the range list with the arguments ResetFreqData uses; a missing
                ' list yields Nothing rather than a default range.
                If FreqData IsNot Nothing AndAlso FreqData.Data IsNot Nothing Then
                    .FreqData = New Frequencies(FreqData.Data, False, 0)
                Else
                    .FreqData = Nothing
                End If
                If FreqData_Default IsNot Nothing AndAlso FreqData_Default.Data IsNot Nothing Then
                    .FreqData_Default = New Frequencies(FreqData_Default.Data, False, 0)
                Else
                    .FreqData_Default = Nothing
                End If

                .Freq = Freq
                .Freq_Default = Freq_Default
                .Freq_Maths = Freq_Maths
                ' Freq_Value is a Nullable(Of Single) value, so the copy does not change when the
                ' source's value is edited later.
                .Freq_Value = Freq_Value

                .Note = Note
                .Note_Default = Note_Default
            End With
            Return obj
        End Function
#End Region
    End Class

#End Region


End Class
