' Handles the reset entries of the victim and interferer property-grid context menus and defines
' the data those grids edit. InitObject keeps an original InputDataHolder and a working clone, and
' inherits undo/redo support. Each reset clones the working data into prevData so an undo entry
' can restore it, then resets the grid item, refreshes the grid and toolbar, and recomputes
' results and the map when the item requires it. InputDataHolder pairs victim and interferer
' inputs with their plot objects and frequency overlap data, and can rebuild linked notice, beam
' and group records. gInputDataVictim exposes victim parameters to a property grid with
' per-property defaults, reset and validation routines.
Imports System.Math
Imports System.ComponentModel
Imports ZendaDor.Coordination
Imports CommonRoutines = ZendaDor.Coordination.Data.CommonRoutines
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.Coordination.Appendix8.Uplink
Imports ZendaDor.BeamDataObjects

Partial Public Class frmAppendix8_Uplink
    Inherits frmDock

    ''' <summary>
    ''' Resets the victim grid's selected item to its default, recording an undo step first. The
    ''' interferer handler below follows the same sequence against iData and pgInputInterferer.
    ''' </summary>
    Private Sub mnuVictimReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVictimReset.Click
        Dim gridItem As GridItem = pgInputVictim.SelectedGridItem
        ' The item's own name and its parent's name are read before the reset, so the top-level
        ' FreqData row can be told apart from a nested property that has the same name.
        Dim strName As String = gridItem.PropertyDescriptor.Name
        Dim strParent As String = ""
        If gridItem.Parent IsNot Nothing AndAlso gridItem.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = gridItem.Parent.PropertyDescriptor.Name
        End If

        ' The snapshot must be taken before ResetValue runs; otherwise the undo entry would hold
        ' the already-reset state.
        prevData = objInit.currentData.Clone
        Dim strUndo As String = objInit.currentData.vData.UndoLabel(gridItem, "Reset")
        ' An empty label from UndoLabel means no undo entry is recorded, although the snapshot has
        ' already been cloned.
        If strUndo <> "" Then
            objInit.AddUndoOperation(strUndo, prevData)
        End If

        objInit.currentData.vData.ResetValue(gridItem)

        ' Only the top-level FreqData row (no parent descriptor) redraws the frequency plot.
        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputVictim.Refresh()
        UpdateToolbar()

        ' Results and the map are recomputed only for items that RequiresUpdate flags, which
        ' avoids a full recalculation for display-only properties.
        If objInit.currentData.vData.RequiresUpdate(gridItem) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    Private Sub contextVictim_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles contextVictim.Opening
        Dim gridItem As GridItem = pgInputVictim.SelectedGridItem
        ' The item is enabled when ShouldSerializeValue returns False. In gInputDataVictim the
        ' per-property ShouldSerialize methods return True when a value equals its default, so
        ' reset is offered for changed values.
        mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(gridItem)
        If mnuVictimReset.Enabled Then
            Dim strValue As String = objInit.currentData.vData.ResetValueString(gridItem)
            ' An empty default is shown as "(none)", giving a menu text such as "Reset to
            ' '(none)'" rather than "Reset to ''".
            If strValue = "" Then
                strValue = "(none)"
            End If
            mnuVictimReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuVictimReset.Text = "Reset"
        End If
    End Sub

    ''' <summary>
    ''' Mirrors mnuVictimReset_Click for the interferer grid, using iData for the undo label, the
    ''' reset and the update check.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInterfererReset.Click
        Dim gridItem As GridItem = pgInputInterferer.SelectedGridItem
        Dim strName As String = gridItem.PropertyDescriptor.Name
        Dim strParent As String = ""
        If gridItem.Parent IsNot Nothing AndAlso gridItem.Parent.PropertyDescriptor IsNot Nothing Then
            strParent = gridItem.Parent.PropertyDescriptor.Name
        End If

        prevData = objInit.currentData.Clone
        Dim strUndo As String = objInit.currentData.iData.UndoLabel(gridItem, "Reset")
        If strUndo <> "" Then
            objInit.AddUndoOperation(strUndo, prevData)
        End If

        objInit.currentData.iData.ResetValue(gridItem)

        If strParent = "" AndAlso strName = "FreqData" Then
            ShowFreqData(objInit.currentData, freqPlot)
        End If

        pgInputInterferer.Refresh()
        UpdateToolbar()

        If objInit.currentData.iData.RequiresUpdate(gridItem) Then
            UpdateResult(Nothing)
            UpdateMap()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors contextVictim_Opening for the interferer grid and menu item.
    ''' </summary>
    Private Sub contextInterferer_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles contextInterferer.Opening
        Dim gridItem As GridItem = pgInputInterferer.SelectedGridItem
        mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(gridItem)
        If mnuInterfererReset.Enabled Then
            Dim strValue As String = objInit.currentData.iData.ResetValueString(gridItem)
            If strValue = "" Then
                strValue = "(none)"
            End If
            mnuInterfererReset.Text = "Reset to '" & strValue & "'"
        Else
            mnuInterfererReset.Text = "Reset"
        End If
    End Sub

    ''' <summary>
    ''' Form state that can be serialized: original and working input data, panel visibility flags
    ''' and saved beam viewer state. The Undo_Redo base class holds the operations added through
    ''' AddUndoOperation.
    ''' </summary>
    <Serializable()> _
    Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable

        ''' <summary>
        ''' origData and currentData are always separate instances; edits go to currentData, so
        ''' origData remains the state the form was opened with.
        ''' </summary>
        Public origData As InputDataHolder
        Public currentData As InputDataHolder

        Public blnShowInput As Boolean = True
        Public blnShowResult As Boolean = True
        Public blnShowBeam As Boolean = True
        Public blnShowFreq As Boolean = True

        ''' <summary>
        ''' Unlike the other panels, the map starts hidden and does not update automatically.
        ''' </summary>
        Public blnShowMap As Boolean = False
        Public blnMapAutoUpdate As Boolean = False

        Public cBeamData As ctrlBeamDataViewer.SaveData

        Public Sub New()
            currentData = New InputDataHolder()
            origData = currentData.Clone
        End Sub

        Public Sub New(ByVal obj As ResultCaseI_Uplink)
            currentData = New InputDataHolder(obj)
            origData = currentData.Clone
        End Sub

        ''' <summary>
        ''' The passed holder becomes origData directly and a clone becomes the working copy, so the
        ''' caller's object is never edited through currentData.
        ''' </summary>
        Public Sub New(ByVal obj As InputDataHolder)
            origData = obj
            currentData = obj.Clone
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Both holders are disposed only on the first call with disposing True; later calls do
            ' nothing because disposedValue is set.
            If Not disposedValue Then
                If disposing Then
                    origData.Dispose()
                    currentData.Dispose()
                End If
            End If
            disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Complete input set for one uplink case: victim and interferer grid data, plus the contour,
    ''' service area, test point and earth station objects drawn for them, and the frequency
    ''' overlap.
    ''' </summary>
    <Serializable()> _
    Public Class InputDataHolder
        Implements ICloneable, IDisposable

        Public vData As gInputDataVictim
        Public vCO As bContourData = Nothing

        Public iData As gInputDataInterferer
        Public iSA As bServiceAreaData = Nothing
        Public iTP As bEarthStationList = Nothing
        Public iES As bEarthStationData = Nothing

        Public assData As AssignmentOverlapData = Nothing

        Public blnUsePolarisation As Boolean = False

        Public AssumptionUseESInterpolation As Boolean = True

        ''' <summary>
        ''' Default case: both orbital positions are 0, simple space-station antenna and
        ''' service-area models are used, and no interferer group is attached to the test points.
        ''' </summary>
        Public Sub New()
            Dim sngVictimOrbitalPosition As Single = 0

            vData = New gInputDataVictim()
            vCO = New bContourData(New Antenna_SpaceStation.Simple(sngVictimOrbitalPosition, 0, True), sngVictimOrbitalPosition, True)

            Dim sngInterfererOrbitalPosition As Single = 0
            iData = New gInputDataInterferer()
            iSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(sngInterfererOrbitalPosition, "SA", "1", True), sngInterfererOrbitalPosition, "SA", "1", True)
            iTP = New bEarthStationList("Interferer Test Points", New cGroupData, sngInterfererOrbitalPosition)
            iES = New bEarthStationData("ES Location", New PointF(sngInterfererOrbitalPosition, 0), bEarthStationData.typES.Specific, sngInterfererOrbitalPosition)
            iES.image = My.Resources.es_antenna
            iES.selectedImage = My.Resources.es_antenna_large

            ' All three frequency ranges default to the same 3400 to 4200 MHz span.
            assData = New AssignmentOverlapData(
                New Frequency("3400", "4200", Frequency.enumType.MHz),
                New Frequency("3400", "4200", Frequency.enumType.MHz),
                New Frequency("3400", "4200", Frequency.enumType.MHz))

            ' The polarisation flag comes from the global options here; the other constructor
            ' takes it from the result case instead.
            blnUsePolarisation = Options.Options.AnalysisAP8UsePolarisation
        End Sub

        ''' <summary>
        ''' Builds the inputs from an existing result case and takes each orbital position from the
        ''' relevant ancestor record.
        ''' </summary>
        Public Sub New(ByVal obj As ResultCaseI_Uplink)
            'Victim data
            vData = New gInputDataVictim(obj)
            ' The victim position is read two Parent levels above the group, and the contour uses
            ' the antenna stored on the group's parent diagrams.
            Dim sngVictimOrbitalPosition As Single = obj.vGroup.Parent.Parent.OrbitalPosition.Value
            Dim antSS As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.vGroup.Parent.Diagrams.antennaCO
            vCO = New bContourData(antSS, sngVictimOrbitalPosition, True)

            'Interferer data
            iData = New gInputDataInterferer(obj)
            Dim sngInterfererOrbitalPosition As Single = obj.iES.Parent.Parent.Parent.OrbitalPosition.Value
            Dim sa As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            ' The interferer's service area is looked up only when the earth station's parent has
            ' an SA number. If that number is missing or FindSA returns Nothing, a service area
            ' with a Nothing model and the placeholder name "SA" and number "1" is built.
            If obj.iES.Parent.SANumber.HasValue = True Then
                sa = obj.iES.Parent.Parent.Diagrams.FindSA(obj.iES.Parent.SANumber.Value, True)
                If sa Is Nothing Then
                    iSA = New bServiceAreaData(sa, sngInterfererOrbitalPosition, "SA", "1", True)
                Else
                    iSA = New bServiceAreaData(sa, sngInterfererOrbitalPosition, sa.SAName, sa.SANumber, True)
                End If
            Else
                iSA = New bServiceAreaData(sa, sngInterfererOrbitalPosition, "SA", "1", True)
            End If
            iTP = New bEarthStationList("Interferer Test Points", obj.iES.Parent, sngInterfererOrbitalPosition)

            ' Without an ES location, iES stays Nothing; Clone and Dispose both allow for this.
            If obj.iESLocation.HasValue = True Then
                iES = New bEarthStationData("Interferer ES Location", obj.iESLocation.Value, bEarthStationData.typES.Specific, sngInterfererOrbitalPosition)
                iES.image = My.Resources.es_antenna
                iES.selectedImage = My.Resources.es_antenna_large
            End If

            'Frequency data
            assData = obj.freq

            'Options
            blnUsePolarisation = obj.blnUsePolarisation

            AssumptionUseESInterpolation = obj.AssumptionUseESInterpolation
        End Sub

        ''' <summary>
        ''' Produces new notice, beam and group records from the victim grid data and links them as
        ''' notice to beam to group. The caller's ByRef variables are replaced.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As cNoticeData, ByRef vBeam As cBeamData, ByRef vGroup As cGroupData)
            'Copy data
            vNotice = vData.Notice.ToNoticeData
            vBeam = vData.Beam.ToBeamData
            vGroup = vData.Group.ToGroupData

            'Establish Parent Relationships
            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
        End Sub

        ''' <summary>
        ''' Interferer equivalent of ToVData: the emission and the associated earth station are both
        ''' attached to the same group under the beam and notice.
        ''' </summary>
        Public Sub ToIData(ByRef iNotice As cNoticeData, ByRef iBeam As cBeamData, ByRef iGroup As cGroupData, ByRef iEmiss As cEmissionData, ByRef iES As cAssociatedEarthStationData)
            'Copy data
            iNotice = iData.Notice.ToNoticeData
            iBeam = iData.Beam.ToBeamData
            iGroup = iData.Group.ToGroupData
            iEmiss = iData.Emiss.ToEmissionData
            iES = iData.ES.ToAssociatedEarthStationData

            'Establish Parent Relationships
            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
            iGroup.AddAssociatedEarthStation(iES)
        End Sub

        Public Function Clone() As InputDataHolder
            ' The default constructor runs first, so any field other than iES that is Nothing in the
            ' source keeps the default object built there; iES becomes Nothing.
            Dim obj As New InputDataHolder

            With obj
                If vData Is Nothing = False Then .vData = vData.Clone
                ' The default objects built by the constructor are disposed before being replaced,
                ' so they are not left undisposed. vData, iData and assData are overwritten
                ' without disposal.
                If vCO Is Nothing = False Then .vCO.Dispose() : .vCO = vCO.Clone

                If iData Is Nothing = False Then .iData = iData.Clone
                If iSA Is Nothing = False Then .iSA.Dispose() : .iSA = iSA.Clone
                If iTP Is Nothing = False Then .iTP.Dispose() : .iTP = iTP.Clone
                ' The default constructor always creates iES, so it can be disposed
                ' unconditionally here before being replaced or cleared.
                .iES.Dispose()
                If iES Is Nothing = False Then .iES = iES.Clone Else .iES = Nothing

                If assData Is Nothing = False Then .assData = assData.Clone

                ' These are copied unconditionally and override the value the default constructor
                ' read from the options.
                .blnUsePolarisation = blnUsePolarisation
                .AssumptionUseESInterpolation = AssumptionUseESInterpolation

            End With

            Return obj
        End Function

        ''' <summary>
        ''' Untyped ICloneable entry point that returns the same deep copy as the typed Clone.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Me.Clone
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Only the plot objects are disposed; each is checked for Nothing because iES and the
            ' others can be absent.
            If Not disposedValue Then
                If disposing Then
                    If vCO Is Nothing = False Then vCO.Dispose()
                    If iSA Is Nothing = False Then iSA.Dispose()
                    If iTP Is Nothing = False Then iTP.Dispose()
                    If iES Is Nothing = False Then iES.Dispose()
                End If
            End If
            disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    <Serializable()> _
    Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' The event is marked NonSerialized so subscribers are not carried into serialized data.
        ''' </summary>
        <NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' The expandable converters let the property grid open Notice, Beam and Group as nested
        ''' rows.
        ''' </summary>
        <Category("Victim Data"), _
         DisplayName("Network Parameters"), _
         Description("Victim Network Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice() As gNoticeData

        <Category("Victim Data"), _
         DisplayName("Beam Parameters"), _
         Description("Victim Beam Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam() As gBeamData

        <Category("Victim Data"), _
         DisplayName("Group Parameters"), _
         Description("Group Parameters."), _
         TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group() As gGroupData

#Region "FreqData"
        <Category("Victim Data"), _
         DisplayName("Frequency Range"), _
         Description("Frequency data."), _
         EditorAttribute(GetType(FrequencyEditor), GetType(Drawing.Design.UITypeEditor)), _
         TypeConverterAttribute(GetType(FrequencyConverter))> _
        Public Property FreqData() As Frequencies

        Private FreqData_Default As Frequencies
        ''' <summary>
        ''' Returns True when the ranges equal their default; the form's reset menu treats that as
        ''' nothing to reset.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return FreqData.Equals(FreqData_Default)
        End Function
        ''' <summary>
        ''' Builds a new Frequencies from the default's Data instead of assigning FreqData_Default
        ''' itself, so the grid is not bound to the stored default object.
        ''' </summary>
        Private Sub ResetFreqData()
            FreqData = New Frequencies(FreqData_Default.Data, False)
        End Sub
        ''' <summary>
        ''' Accepts only a Frequencies instance. Any other value shows a message and returns False
        ''' so the update can be rejected.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies = True Then
                Return True
            Else
                MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                           "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK")
                Return False
            End If
        End Function
#End Region

#Region "Frequency"

        ''' <summary>
        ''' The text shown in the grid. The numeric result lives in Freq_Value, and any formula text
        ''' is kept in Freq_Maths.
        ''' </summary>
        <Category("Victim Data"), _
         DisplayName("Analysis Frequency"), _
         Description("Frequency data.")> _
        Public Property Freq() As String

        ''' <summary>
        ''' Nullable, so a case with no default frequency compares and resets against an empty text.
        ''' </summary>
        Private Freq_Default As Single?
        Private Function ShouldSerializeFreq() As Boolean
            Return Freq = Freq_Default.ToString
        End Function
        ''' <summary>
        ''' Restores all three related fields together so the text, the formula and the number stay
        ''' consistent.
        ''' </summary>
        Private Sub ResetFreq()
            Freq = Freq_Default.ToString
            Freq_Maths = ""
            Freq_Value = Freq_Default
        End Sub
        ''' <summary>
        ''' Returns False without changing the fields when the input cannot be understood. On
        ''' success it sets Freq_Value and Freq_Maths.
        ''' </summary>
        Private Function ValidateUpdateFreq(ByVal objValue As Object) As Boolean
            ' A blank entry is accepted and clears the frequency: Freq_Value becomes Nothing
            ' rather than 0.
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Freq_Maths = ""
                Freq_Value = Nothing
            Else
                ' Expressions are evaluated once here; the result is narrowed from Double to
                ' Single when stored, and the text is kept so it can be shown or recalculated.
                If CommonRoutines.IsMathsExpression(objValue.ToString) Then
                    Dim dblValue As Double? = CommonRoutines.MathsParse(objValue.ToString)
                    If dblValue Is Nothing Then
                        MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, _
                                   "Could not parse maths expression specified for Frequency.", frmMessage.enumButton.Button1, "OK")
                        Return False
                    End If

                    Freq_Maths = objValue.ToString
                    Freq_Value = dblValue

                Else
                    ' A plain number such as "3800" gives Freq_Value 3800 and an empty Freq_Maths;
                    ' text like "abc" fails TryParse and is rejected.
                    Dim sfValue As Single
                    If Single.TryParse(objValue.ToString, sfValue) = True Then
                        Freq_Maths = ""
                        Freq_Value = sfValue
                    Else
                        MessageBox(Nothing, "frmAppendix8_Uplink.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                                   "Frequency must be a numeric value.", frmMessage.enumButton.Button1, "OK")
                        Return False
                    End If
                End If
            End If
            Return True
        End Function

        Private Freq_Maths As String
        Public Freq_Value As Single?

#End Region

#Region "Note"

        <Category("Victim Data"), _
            DisplayName("Note"), _
            Description("Note - provides a place to create notes associated with this data."), _
            Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
            TypeConverter(GetType(NoteConverter))> _
        Public Property Note() As String

        Private Note_Default As String
        Private Function ShouldSerializeNote() As Boolean
            ' Returns True when the note equals its default. Note_Default is not set by either
            ' constructor, so it starts as Nothing.
            Return (Note = Note_Default)
        End Function
        Private Sub ResetNote()
            Note = Note_Default
        End Sub
        ''' <summary>
        ''' Any note text is accepted.
        ''' </summary>
        Private Function ValidateUpdateNote(objValue As Object) As Boolean
            Return True
        End Function

#End Region

        ''' <summary>
        ''' The default victim uses empty notice, beam and group records and a single 3400 to 4200
        ''' MHz range. The analysis frequency is 3800 MHz, which is the midpoint of that range.
        ''' </summary>
        Public Sub New()
            Notice = New gNoticeData(New cNoticeData)
            Beam = New gBeamData(New cBeamData)
            Group = New gGroupData(New cGroupData)

            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True)
            ' The default is a separate clone so later edits to FreqData cannot change what reset
            ' restores.
            FreqData_Default = FreqData.Clone

            Freq_Default = 3800
            Freq_Value = 3800
            Freq = Freq_Value.ToString
        End Sub

        ''' <summary>
        ''' Clones the group, its beam and its notice from the result case so grid edits do not
        ''' reach the result's own records.
        ''' </summary>
        Public Sub New(ByVal obj As ResultCaseI_Uplink)
            Dim noticeData As cNoticeData = obj.vGroup.Parent.Parent.Clone
            Dim beamData As cBeamData = obj.vGroup.Parent.Clone
            ' Diagrams are cleared on the cloned beam only; the antenna pattern is used through
            ' the holder's contour object instead.
            beamData.Diagrams = Nothing
            Dim groupData As cGroupData = obj.vGroup.Clone

            Notice = New gNoticeData(noticeData)
            Beam = New gBeamData(beamData)
            Group = New gGroupData(groupData)

            FreqData = groupData.Freq.Clone
            FreqData_Default = groupData.Freq.Clone

            ' The default and current analysis frequency both start at the case's assigned overlap
            ' frequency in MHz.
            Freq_Default = obj.freq.overlap.Assigned(Frequency.enumType.MHz)
            Freq_Value = obj.freq.overlap.Assigned(Frequency.enumType.MHz)
            Freq = Freq_Value.ToString
        End Sub

        ''' <summary>
        ''' Turns off the display flags for notice, beam and group fields that this appendix does
        ''' not use, so those rows are not offered in the grid.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False
            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showIsSteerable = False
            Group.showSANumber = False
            Group.showPolarisationAngle = False
        End Sub

        ''' <summary>
        ''' Merges the report variables of notice, beam and group, each requested with the "V"
        ''' prefix.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim output As New Dictionary(Of String, String)

            'Add in network parameters
            For Each kvp As KeyValuePair(Of String, String) In Notice.ReportVariables("V")
                ' The first occurrence of a key wins: a beam or group key that is already in the
                ' output from the notice is skipped.
                If output.ContainsKey(kvp.Key) = False Then output.Add(kvp.Key, kvp.Value)
            Next

            'Add in beam parameters
            For Each kvp As KeyValuePair(Of String, String) In Beam.ReportVariables("V")
                If output.ContainsKey(kvp.Key) = False Then output.Add(kvp.Key, kvp.Value)
            Next

            'Add in group parameters
            For Each kvp As KeyValuePair(Of String, String) In Group.ReportVariables("V")
                If output.ContainsKey(kvp.Key) = False Then output.Add(kvp.Key, kvp.Value)
            Next

            Return output
        End Function

        ''' <summary>
        ''' The default constructor runs first and its objects are then overwritten. Notice, Beam
        ''' and Group are cloned so the copy and the source can be edited independently.
        ''' </summary>
        Public Function Clone() As gInputDataVictim
            Dim output As New gInputDataVictim

            With output
                .Notice = Notice.Clone
                .Beam = Beam.Clone
                .Group = Group.Clone

                ' The ranges are rebuilt from Data. A missing object or missing Data gives Nothing
                ' rather than the constructor's 3400 to 4200 MHz default.
                If FreqData Is Nothing = False AndAlso FreqData.Data Is Nothing = False Then
                    .FreqData = New Frequencies(FreqData.Data, False)
                Else
                    .FreqData = Nothing
                End If

                If FreqData_Default Is Nothing = False AndAlso FreqData_Default.Data Is Nothing = False Then
                    .FreqData_Default = New Frequencies(FreqData_Default.Data, False)
                Else
                    .FreqData_Default = Nothing
                End If

                ' Freq_Maths is copied with the text and value so a formula entry remains a
                ' formula in the clone.
                .Freq = Freq
                .Freq_Default = Freq_Default
                .Freq_Maths = Freq_Maths
                .Freq_Value = Freq_Value

                .Note = Note
                .Note_Default = Note_Default

            End With

            Return output
        End Function

    End Class

End Class
