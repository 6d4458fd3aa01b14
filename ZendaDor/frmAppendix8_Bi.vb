' Runs a docked form for a bidirectional Appendix8 check between a victim and an interferer
' network. The victim and interferer inputs are edited in two property grids, their AG/GSO antenna
' data sits in a beam viewer tree, and their frequency ranges are drawn in a plot. InitObject
' keeps the original and current InputDataHolder along with the undo/redo history. Each edit path
' stores a prevData snapshot of the state before the change as the undo entry. After an edit that
' affects the outcome, ConstructResult turns the current holder into a Result or an error string,
' and UpdateResult shows it through gResult. ConstructLocalVariables gathers the same inputs,
' images and results into a keyword dictionary for report templates.
Imports System.ComponentModel
Imports ZendaDor.BeamDataObjects
Imports ZendaDor.Coordination.Appendix8
Imports ZendaDor.Coordination.Data

''' <summary>
''' Docked form bound to one InitObject through Initialize. Most handlers below dereference objInit
''' and objInit.currentData, so they depend on Initialize having received a valid InitObject first.
''' </summary>
Public Class frmAppendix8_Bi
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' State that SaveData hands out and Initialize takes back. origData is the baseline that the
    ''' Reset tool returns to, and currentData is the holder the grids edit. The Undo_Redo base
    ''' keeps the InputDataHolder snapshots passed to AddUndoOperation. The four show flags mirror
    ''' the toolbar toggles, and cBeamData holds the beam viewer's own saved view state.
    ''' </summary>
    <Serializable()> _
    Public Class InitObject
        Inherits Undo_Redo
        Implements IDisposable

        Public origData As InputDataHolder
        Public currentData As InputDataHolder

        Public blnShowInput As Boolean = True
        Public blnShowResult As Boolean = True

        Public blnShowBeam As Boolean = True
        Public blnShowFreq As Boolean = True

        Public cBeamData As ctrlBeamDataViewer.SaveData

        Public Sub New()
            currentData = New InputDataHolder()
            ' The baseline is a clone, so edits made to currentData never alter what Reset
            ' restores.
            origData = currentData.Clone()
        End Sub
        Public Sub New(obj As ResultCaseII)
            currentData = New InputDataHolder(obj)
            origData = currentData.Clone()
        End Sub
        ''' <summary>
        ''' Unlike the other constructors, the given holder itself becomes the baseline and only
        ''' currentData is a copy. Further changes to obj by the caller therefore change what Reset
        ''' restores.
        ''' </summary>
        Public Sub New(obj As InputDataHolder)
            origData = obj
            currentData = obj.Clone()
        End Sub

#Region "IDisposable Support"

        'To detect redundant calls
        Private disposedValue As Boolean

        'IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' disposedValue keeps a second call from disposing the holders twice. The holders are
            ' disposed only when disposing is True, which is the case through Dispose().
            If Not disposedValue Then
                If disposing Then
                    'Dispose of disposable container types.
                    origData.Dispose()
                    currentData.Dispose()
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
    ''' <summary>
    ''' Complete input for one calculation. It holds the victim and interferer grid data, each
    ''' side's AG/GSO antenna data as bGSOData, the assignment overlap that chose the analysis
    ''' frequency, and whether polarisation isolation applies. Every undo snapshot is a Clone of
    ''' this class, so Clone must copy each field an edit can change.
    ''' </summary>
    <Serializable()> _
    Public Class InputDataHolder
        Implements ICloneable
        Implements IDisposable

        Public vData As gInputDataVictim
        ''' <summary>
        ''' Victim antenna data. ConstructResult reads the victim receive gain from it, and the beam
        ''' viewer tree displays it under the victim folder.
        ''' </summary>
        Public vGSO As bGSOData = Nothing

        Public iData As gInputDataInterferer
        ''' <summary>
        ''' Interferer antenna data. ConstructResult reads the interferer transmit gain toward the
        ''' victim's orbital position from it.
        ''' </summary>
        Public iGSO As bGSOData = Nothing

        ''' <summary>
        ''' Victim range, interferer range and their overlap. ShowFreqData highlights the matching
        ''' ranges and draws the overlap marker from this object.
        ''' </summary>
        Public assData As AssignmentOverlapData = Nothing

        ''' <summary>
        ''' When False, ConstructResult uses a polarisation factor of 1 instead of calling
        ''' AP8_PolarisationIsolation.
        ''' </summary>
        Public blnUsePolarisation As Boolean = False

        ''' <summary>
        ''' Builds a default holder. All three frequency slots of assData are 3400–4200 MHz, which
        ''' matches the single default range of vData and iData, so the plot highlights both
        ''' defaults. The polarisation flag starts from the application options.
        ''' </summary>
        Public Sub New()
            vData = New gInputDataVictim()

            vGSO = New bGSOData(New AGGSO_SpaceStation.Simple(0, 0, True), 0, True)

            iData = New gInputDataInterferer()

            iGSO = New bGSOData(New AGGSO_SpaceStation.Simple(0, 0, True), 0, True)

            assData = New AssignmentOverlapData(New Frequency("3400", "4200", Frequency.enumType.MHz), _
                                                New Frequency("3400", "4200", Frequency.enumType.MHz), _
                                                New Frequency("3400", "4200", Frequency.enumType.MHz))

            blnUsePolarisation = Options.Options.AnalysisAP8UsePolarisation
        End Sub
        ''' <summary>
        ''' Builds the holder from a result case. For each side, the AG/GSO data comes from the
        ''' beam's aggsoCO diagram when one exists. Otherwise an antennaCO diagram is converted with
        ''' the beam gain. If neither route applies, the GSO field stays Nothing, and
        ''' ConstructResult later reports that side's AG/GSO data as not defined.
        ''' </summary>
        Public Sub New(obj As ResultCaseII)
            vData = New gInputDataVictim(obj)
            ' The victim group's grandparent is its notice, and the notice's orbital position
            ' places the victim GSO data on the arc.
            Dim vOrbPos As Single = obj.vGroup.Parent.Parent.OrbitalPosition.Value
            If obj.vGroup.Parent.Diagrams.aggsoCO Is Nothing Then
                If obj.vGroup.Parent.Diagrams.antennaCO IsNot Nothing AndAlso obj.vGroup.Parent.Gain.HasValue Then
                    Dim AGGSO As AGGSO_SpaceStation.interfaceSpaceStationAGGSO = obj.vGroup.Parent.Diagrams.antennaCO.ToAGGSO(obj.vGroup.Parent.Gain.Value)
                    vGSO = New bGSOData(AGGSO, vOrbPos, True)
                End If
            Else
                Dim AGGSO As AGGSO_SpaceStation.interfaceSpaceStationAGGSO = obj.vGroup.Parent.Diagrams.aggsoCO
                vGSO = New bGSOData(AGGSO, vOrbPos, True)
            End If

            iData = New gInputDataInterferer(obj)
            ' The interferer chain is one level deeper than the victim's: emission, then group,
            ' then beam, then notice.
            Dim iOrbPos As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            If obj.iEmiss.Parent.Parent.Diagrams.aggsoCO Is Nothing Then
                If obj.iEmiss.Parent.Parent.Diagrams.antennaCO IsNot Nothing AndAlso obj.iEmiss.Parent.Parent.Gain.HasValue Then
                    Dim AGGSO As AGGSO_SpaceStation.interfaceSpaceStationAGGSO = obj.iEmiss.Parent.Parent.Diagrams.antennaCO.ToAGGSO(obj.iEmiss.Parent.Parent.Gain.Value)
                    iGSO = New bGSOData(AGGSO, iOrbPos, True)
                End If
            Else
                Dim AGGSO As AGGSO_SpaceStation.interfaceSpaceStationAGGSO = obj.iEmiss.Parent.Parent.Diagrams.aggsoCO
                iGSO = New bGSOData(AGGSO, iOrbPos, True)
            End If

            ' assData refers to the same object as obj.freq and is not copied here.
            assData = obj.freq

            blnUsePolarisation = obj.blnUsePolarisation
        End Sub

        ''' <summary>
        ''' Rebuilds plain cNoticeData, cBeamData and cGroupData objects from the grid wrappers. It
        ''' then links them into a notice, beam, group hierarchy for ConstructResult, which uses
        ''' them for CalculateGeoCentricAngle and AP8_PolarisationIsolation.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As cNoticeData, ByRef vBeam As cBeamData, ByRef vGroup As cGroupData)
            vNotice = Me.vData.Notice.ToNoticeData()
            vBeam = Me.vData.Beam.ToBeamData()
            vGroup = Me.vData.Group.ToGroupData()

            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
        End Sub
        ''' <summary>
        ''' Interferer equivalent of ToVData, with one more level so that the emission hangs under
        ''' the group.
        ''' </summary>
        Public Sub ToIData(ByRef iNotice As cNoticeData, ByRef iBeam As cBeamData, ByRef iGroup As cGroupData, ByRef iEmiss As cEmissionData)
            iNotice = Me.iData.Notice.ToNoticeData()
            iBeam = Me.iData.Beam.ToBeamData()
            iGroup = Me.iData.Group.ToGroupData()
            iEmiss = Me.iData.Emiss.ToEmissionData()

            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
        End Sub

#Region "Cloning Functions"

        ''' <summary>
        ''' The default constructor runs first, so any field that is Nothing in the source keeps the
        ''' fresh default instead of becoming Nothing. For example, a holder whose vGSO is Nothing
        ''' clones to a holder with a default bGSOData.
        ''' </summary>
        Public Function Clone() As InputDataHolder
            Dim obj As New InputDataHolder

            With obj
                If vData IsNot Nothing Then
                    .vData = vData.Clone()
                End If
                If vGSO IsNot Nothing Then
                    .vGSO = vGSO.Clone()
                End If

                If iData IsNot Nothing Then
                    .iData = iData.Clone()
                End If
                If iGSO IsNot Nothing Then
                    .iGSO = iGSO.Clone()
                End If
                If assData IsNot Nothing Then
                    .assData = assData.Clone()
                End If

                ' The flag is copied explicitly because New() has just set it from the options.
                .blnUsePolarisation = Me.blnUsePolarisation
            End With

            Return obj
        End Function
        ''' <summary>
        ''' ICloneable entry point. It returns the same typed clone.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

#End Region

#Region "IDisposable Support"

        'To detect redundant calls
        Private disposedValue As Boolean

        'IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only the two GSO objects are disposed here. The grid data and assData are left as
            ' they are.
            If Not Me.disposedValue Then
                If disposing Then
                    'Dispose of disposable container types.
                    If Me.vGSO IsNot Nothing Then
                        Me.vGSO.Dispose()
                    End If
                    If Me.iGSO IsNot Nothing Then
                        Me.iGSO.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
    ''' <summary>
    ''' Victim side as shown in pgInputVictim. Notice, Beam and Group wrap the network data as
    ''' expandable nodes, while FreqData, Freq and Note are top-level properties checked here. Every
    ''' grid method dispatches on the parent property name ("Notice", "Beam", "Group", or "" for
    ''' top-level rows), so renaming these properties changes how edits are routed. Persistence goes
    ''' through the ISerializable members at the end.
    ''' </summary>
    <Serializable()> _
    Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

#Region "gUpdate"

#Region "Notice"

        ''' <summary>
        ''' modExpandableObjectConverter lets the wrapper refresh its view each time its rows are
        ''' listed in the grid.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Network Parameters")>
        <Description("Victim Network Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Notice As gNoticeData

#End Region
#Region "Beam"

        <Category("Victim Data")>
        <DisplayName("Beam Parameters")>
        <Description("Victim Beam Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Beam As gBeamData

#End Region
#Region "Group"

        <Category("Victim Data")>
        <DisplayName("Group Parameters")>
        <Description("Group Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Group As gGroupData

#End Region

#End Region

#Region "Freq"

        ''' <summary>
        ''' Victim frequency ranges, edited with FrequencyEditor. ShowFreqData draws one uplink
        ''' transponder for each entry, and freqPlot_SelectedObjectChanged searches these ranges for
        ''' overlaps.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Frequency Range")>
        <Description("Frequency data.")>
        <Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(FrequencyConverter))>
        Public Property FreqData As Frequencies
        ''' <summary>
        ''' Value restored by ResetFreqData and shown in the reset menu text by ResetValueString.
        ''' </summary>
        Private FreqData_Default As Frequencies
        ''' <summary>
        ''' The property descriptor finds this method by name. It returns True when the list equals
        ''' its default, and contextVictim_Opening enables the reset item only when the descriptor
        ''' reports False.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return FreqData.Equals(FreqData_Default)
        End Function
        Private Sub ResetFreqData()
            Me.FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub
        ''' <summary>
        ''' Accepts any Frequencies value. Anything else shows a message and returns False, and
        ''' ValidateUpdate then writes the old value back.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If (TypeOf objValue Is Frequencies) Then
                Return True
            Else
                MessageBox(Nothing, "frmAppendix8_Bi.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Display text of the analysis frequency in MHz. It holds either a number or a maths
        ''' expression. Freq_Value carries the parsed number that ConstructResult uses, and
        ''' Freq_Maths keeps the expression text.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Analysis Frequency")>
        <Description("Frequency data.")>
        Public Property Freq As String
        ''' <summary>
        ''' Nullable, so a blank default prints as an empty string.
        ''' </summary>
        Private Freq_Default As Single?
        Private Function ShouldSerializeFreq() As Boolean
            ' Compares display text with the default's text. The text '3800' matches a default of
            ' 3800, but an expression that evaluates to 3800 does not.
            Return Freq = Freq_Default.ToString()
        End Function
        ''' <summary>
        ''' Restores the default number and drops any expression, so the next UpdateSelected shows
        ''' the number.
        ''' </summary>
        Private Sub ResetFreq()
            Me.Freq = Freq_Default.ToString()
            Me.Freq_Maths = ""
            Me.Freq_Value = Freq_Default
        End Sub
        ''' <summary>
        ''' Parses the text the user typed. Empty input clears the value and is accepted. Text
        ''' flagged by IsMathsExpression is evaluated with MathsParse; on success the text goes to
        ''' Freq_Maths and the result is narrowed to Single, so an expression giving 3812.5 sets
        ''' Freq_Value to 3812.5. Any other text must pass Single.TryParse: '3800' sets 3800 and
        ''' clears Freq_Maths, while 'abc' shows a message and returns False.
        ''' </summary>
        Private Function ValidateUpdateFreq(ByVal objValue As Object) As Boolean
            If objValue Is Nothing OrElse objValue.ToString() = "" Then
                Me.Freq_Maths = ""
                ' With a blank Freq_Value, UpdateResult shows 'No frequency value specified.'
                ' instead of a result.
                Me.Freq_Value = Nothing 'blank value
            Else
                Dim strValue As String = objValue.ToString()
                If CommonRoutines.IsMathsExpression(strValue) Then
                    'it is a maths expression
                    Dim mathsResult As Double? = CommonRoutines.MathsParse(strValue)
                    If mathsResult.HasValue Then
                        Me.Freq_Maths = strValue
                        Me.Freq_Value = CSng(mathsResult.Value)
                    Else
                        'error parsing the maths expression
                        MessageBox(Nothing, "frmAppendix8_Bi.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Frequency.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    'it is not a maths expression
                    Dim sngValue As Single
                    If Single.TryParse(strValue, sngValue) Then
                        Me.Freq_Maths = ""
                        Me.Freq_Value = sngValue
                    Else
                        MessageBox(Nothing, "frmAppendix8_Bi.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Empty unless the last accepted entry was an expression. UpdateSelected swaps this text
        ''' into Freq while the Freq row is selected.
        ''' </summary>
        Private Freq_Maths As String
        ''' <summary>
        ''' Public because the form, ConstructResult and ConstructLocalVariables read it directly,
        ''' and freqPlot_SelectedObjectChanged writes it.
        ''' </summary>
        Public Freq_Value As Single?

#End Region
#Region "Note"

        <Category("Victim Data")>
        <DisplayName("Note")>
        <Description("Note - provides a place to create notes associated with this data.")>
        <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(NoteConverter))>
        Public Property Note As String
        ''' <summary>
        ''' Default note used by ResetNote and by the reset menu text.
        ''' </summary>
        Private Note_Default As String
        Private Function ShouldSerializeNote() As Boolean
            ' Same pattern as FreqData: returns True when the note equals its default, which
            ' leaves the reset item disabled.
            Return Note = Note_Default
        End Function
        Private Sub ResetNote()
            Me.Note = Note_Default
        End Sub
        ''' <summary>
        ''' Any note text is accepted.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function

#End Region

        ''' <summary>
        ''' Fresh empty network data with one 3400–4200 MHz range. The default analysis frequency of
        ''' 3800 is that range's midpoint: (3400 + 4200) / 2 = 3800.
        ''' </summary>
        Public Sub New()
            Notice = New gNoticeData(New cNoticeData)
            Beam = New gBeamData(New cBeamData)
            Group = New gGroupData(New cGroupData)

            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            ' The default is a separate clone, so edits to FreqData leave it untouched.
            FreqData_Default = FreqData.Clone()

            Freq_Default = 3800
            Freq_Value = 3800
            Freq = Freq_Value.ToString()
        End Sub
        ''' <summary>
        ''' Copies notice, beam and group from the result case, so grid edits do not touch the
        ''' source objects. The beam copy has its Diagrams cleared, and InputDataHolder carries the
        ''' antenna data separately as vGSO. Both the value and the default of the analysis
        ''' frequency come from the assigned overlap in MHz.
        ''' </summary>
        Public Sub New(obj As ResultCaseII)
            Dim newNoticeData As cNoticeData = obj.vGroup.Parent.Parent.Clone
            Dim newBeamData As cBeamData = obj.vGroup.Parent.Clone()
            newBeamData.Diagrams = Nothing
            Dim newGroupData As cGroupData = obj.vGroup.Clone()

            Notice = New gNoticeData(newNoticeData)
            Beam = New gBeamData(newBeamData) 'beam data
            Group = New gGroupData(newGroupData) 'group data

            FreqData = newGroupData.Freq.Clone()
            FreqData_Default = newGroupData.Freq.Clone()

            Freq_Default = obj.freq.overlap.Assigned(Frequency.enumType.MHz)
            Freq_Value = obj.freq.overlap.Assigned(Frequency.enumType.MHz)
            Freq = Freq_Value.ToString()
        End Sub

        ''' <summary>
        ''' Turns off wrapper rows that this analysis does not show. DisplayData calls it each time
        ''' the object is bound to the grid.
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
        ''' Merges the keyword lists of the three wrappers, each built with the prefix 'V'. When two
        ''' wrappers give the same key, the earlier source wins, in the order Notice, Beam, Group.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim dict As New Dictionary(Of String, String)

            For Each kvPair In Notice.ReportVariables("V")
                If dict.ContainsKey(kvPair.Key) = False Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next
            For Each kvPair In Beam.ReportVariables("V")
                If dict.ContainsKey(kvPair.Key) = False Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next
            For Each kvPair In Group.ReportVariables("V")
                If dict.ContainsKey(kvPair.Key) = False Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next

            Return dict
        End Function

#Region "Cloning Functions"

        ''' <summary>
        ''' Starts from the default constructor and then overwrites every field. The clone therefore
        ''' also carries Freq_Maths and the defaults that the reset methods use. Nested wrappers are
        ''' cloned through their own Clone.
        ''' </summary>
        Public Function Clone() As gInputDataVictim
            Dim obj As New gInputDataVictim

            With obj
                .Notice = Notice.Clone()
                .Beam = Beam.Clone()
                .Group = Group.Clone()

                ' A Frequencies object is built from the source's Data. A missing object or list
                ' leaves the clone's field as Nothing.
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

                ' Freq is copied as displayed, which may be expression text rather than the
                ' number.
                .Freq = Me.Freq
                .Freq_Default = Me.Freq_Default
                .Freq_Maths = Me.Freq_Maths
                .Freq_Value = Me.Freq_Value

                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With

            Return obj
        End Function

#End Region

        ''' <summary>
        ''' Called from the grid's PropertyValueChanged after the new value has already been
        ''' written. Changes under Notice, Beam or Group go to that wrapper's own ValidateUpdate.
        ''' Top-level changes are checked here, and a rejected one is written back through the
        ''' descriptor. A row with no rule, or an unknown parent, shows an error with a
        ''' contact-support choice and returns False, so the form records no undo entry.
        ''' </summary>
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            Dim label As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If

            Dim objValue = obj.ChangedItem.Value

            Dim blnValidated As Boolean = False
            Select Case parentLabel
                Case "Notice"
                    ' If the parent value is not the expected wrapper, the change counts as not
                    ' validated and no message is shown.
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        blnValidated = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                    Return blnValidated
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        blnValidated = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                    Return blnValidated
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        blnValidated = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                    Return blnValidated
                Case ""
                    Select Case label
                        Case "FreqData"
                            blnValidated = ValidateUpdateFreqData(objValue)
                        Case "Freq"
                            blnValidated = Me.ValidateUpdateFreq(objValue)
                        Case "Note"
                            blnValidated = Me.ValidateUpdateNote(objValue)
                        Case Else
                            If MessageBox(Nothing, "frmAppendix8_Bi.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim strSubject As String = "ZendaDor Support Request"
                                Dim strMessage As String = "Error Message: frmAppendix8_Bi.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                ContactSupport(strSubject, strMessage)
                            End If
                            blnValidated = False
                    End Select

                    ' Only top-level rows are reverted here. Nested rows rely on their wrapper's
                    ' own handling.
                    If Not blnValidated Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                    Return blnValidated
                Case Else
                    If MessageBox(Nothing, "frmAppendix8_Bi.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strMessage As String = "Error Message: frmAppendix8_Bi.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        ContactSupport(strSubject, strMessage)
                    End If

                    'cannot find the selected property
                    Return False
            End Select
        End Function
        ''' <summary>
        ''' Tells each wrapper which of its rows is selected, passing Nothing to the others, then
        ''' decides how Freq is displayed. While the Freq row is selected and an expression was
        ''' entered, the expression text is shown so it can be edited. In every other case the
        ''' number is shown, so selecting another row turns the displayed expression back into its
        ''' evaluated value.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gBeamData Then
                Me.Beam.UpdateSelected(obj)
            Else
                Me.Beam.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gGroupData Then
                Me.Group.UpdateSelected(obj)
            Else
                Me.Group.UpdateSelected(Nothing)
            End If

            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                If obj.PropertyDescriptor.Name = "Freq" AndAlso Freq_Maths <> "" Then
                    Freq = Freq_Maths
                    Return
                End If
            End If

            'default operation
            Freq = Freq_Value.ToString()
        End Sub
        ''' <summary>
        ''' Reports whether a changed row affects the calculated result; the form reruns
        ''' UpdateResult only when this is True. The rows that count are the orbital position and
        ''' both longitudinal tolerances under Notice, Polarisation under Group, and the top-level
        ''' Freq. Every other row, including all Beam rows, FreqData and Note, ends at the final
        ''' Return False.
        ''' </summary>
        Public Function RequiresUpdate(obj As GridItem) As Boolean
            Dim label As String = obj.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    Select Case label
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case "Beam"

                Case "Group"
                    Select Case label
                        Case "Polarisation"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case ""
                    Select Case label
                        Case "FreqData"

                        Case "Freq"
                            Return True
                        Case "Note"

                    End Select
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Builds undo text from the prefix, 'Victim' and the wrapper's display name for the row,
        ''' for example 'Modify Victim' plus that name. An empty string means no undo entry is
        ''' added. OrbitalPosition under Notice returns empty; orbital moves made through the
        ''' MoveOrbitalPositionRoutine event are recorded by MoveVictimOrbitalPosition instead.
        ''' </summary>
        Public Function UndoLabel(obj As GridItem, preFix As String) As String
            Dim label As String = obj.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    If label <> "OrbitalPosition" Then
                        If TypeOf obj.Parent.Value Is gNoticeData Then
                            Return preFix & " Victim " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(label)
                        End If
                    End If
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(label)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then
                        Return preFix & " Victim " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(label)
                    End If
                Case ""
                    Select Case label
                        Case "FreqData"
                            Return preFix & " Victim Frequency Data"
                        Case "Freq"
                            Return preFix & " Analysed Frequency"
                        Case "Note"
                            Return preFix & " Victim Note"
                    End Select
            End Select

            Return ""
        End Function
        ''' <summary>
        ''' Asks the row's descriptor about the object that owns the row: the wrapper for nested
        ''' rows, or this object for top-level rows. The descriptor then reaches that owner's
        ''' ShouldSerialize method. With no row, or an unknown parent, it returns True, which leaves
        ''' the reset menu item disabled.
        ''' </summary>
        Public Function ShouldSerializeValue(obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim parentLabel As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                    parentLabel = obj.Parent.PropertyDescriptor.Name
                End If

                Select Case parentLabel
                    Case "Notice"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Group)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                    Case Else
                        'keep default
                End Select
            End If

            Return True
        End Function
        ''' <summary>
        ''' Text of the default that a reset would restore, for the reset menu item. The converters
        ''' make it read as the grid shows it, for example the frequency list's text form or a
        ''' note's first line.
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            Dim label As String = obj.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    Return Me.Notice.ResetValueString(obj)
                Case "Beam"
                    Return Me.Beam.ResetValueString(obj)
                Case "Group"
                    Return Me.Group.ResetValueString(obj)
                Case ""
                    Select Case obj.PropertyDescriptor.Name
                        Case "FreqData"
                            Return (New FrequencyConverter).ConvertToString(Me.FreqData_Default)
                        Case "Freq"
                            Return Me.Freq_Default.ToString()
                        Case "Note"
                            Return (New NoteConverter).ConvertToString(Me.Note_Default)
                    End Select
            End Select

            Return ""
        End Function
        ''' <summary>
        ''' Resets through the descriptor on the owning object, which calls that owner's Reset
        ''' method. For example, ResetFreq restores the number and clears any expression.
        ''' </summary>
        Public Sub ResetValue(obj As GridItem)
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Me.Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Me.Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Me.Group)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub
        ''' <summary>
        ''' Forwards the Notice wrapper's orbital move event through this object, so the form
        ''' subscribes to one event per side. DisplayData removes the handler before adding it,
        ''' because adding it twice would forward each move twice.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        Public Sub RemoveEventHandlers()
            RemoveHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' The event's subscribers are kept out of serialized data.
        ''' </summary>
        <NonSerialized()>
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        ''' <summary>
        ''' Relays a move raised by Notice with this object as sender. The same args instance
        ''' travels on, so blnFailed set by the form reaches the original raiser.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, e As gNoticeData.MoveEventArgs)
            Me.OnMoveOrbitalPositionRoutine(e)
        End Sub

#Region "ISerialized Constructors"

        ''' <summary>
        ''' Keys must match GetObjectData exactly. Freq itself is not stored and is rebuilt from
        ''' Freq_Value, so a saved expression shows again only when UpdateSelected swaps in
        ''' Freq_Maths.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            Notice = DirectCast(info.GetValue("1", GetType(gNoticeData)), gNoticeData)
            Beam = DirectCast(info.GetValue("2", GetType(gBeamData)), gBeamData)
            Group = DirectCast(info.GetValue("3", GetType(gGroupData)), gGroupData)

            FreqData = DirectCast(info.GetValue("6", GetType(Frequencies)), Frequencies)
            FreqData_Default = DirectCast(info.GetValue("6d", GetType(Frequencies)), Frequencies)

            Freq_Value = DirectCast(info.GetValue("7", GetType(Single?)), Single?)
            Freq_Default = DirectCast(info.GetValue("7d", GetType(Single?)), Single?)
            Freq_Maths = DirectCast(info.GetValue("7m", GetType(String)), String)
            Freq = Freq_Value.ToString()

            Note = DirectCast(info.GetValue("12", GetType(String)), String)
            Note_Default = DirectCast(info.GetValue("12d", GetType(String)), String)
        End Sub
        ''' <summary>
        ''' Keys are short strings paired with the constructor above. Renaming a key on one side
        ''' only makes GetValue fail when the saved data is read.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)

            info.AddValue("6", FreqData)
            info.AddValue("6d", FreqData_Default)

            info.AddValue("7", Freq_Value)
            info.AddValue("7d", Freq_Default)
            info.AddValue("7m", Freq_Maths)

            info.AddValue("12", Note)
            info.AddValue("12d", Note_Default)
        End Sub
        ''' <summary>
        ''' Before listing child rows, it calls UpdateView on any value that implements gUpdateView,
        ''' so the value can refresh what it exposes each time the node expands.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overloads Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection
                If TypeOf value Is gUpdateView Then
                    DirectCast(value, gUpdateView).UpdateView()
                End If

                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class
        ''' <summary>
        ''' Shows only the first line of a note in the grid. 'Line one' followed by CRLF and 'Line
        ''' two' shows 'Line one'. An empty note, a note whose first line is empty, or a non-string
        ''' value shows '(none)'.
        ''' </summary>
        Public Class NoteConverter
            Inherits TypeConverter

            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If destinationType Is GetType(System.String) AndAlso TypeOf value Is String Then
                    ' Only CRLF splits lines, so a note that uses bare LF breaks is shown whole as
                    ' its first line.
                    Dim lstLines As List(Of String) = Split(CType(value, String), vbCrLf).ToList

                    If lstLines Is Nothing OrElse lstLines.Count = 0 Then
                        Return "(none)"
                    ElseIf lstLines(0) = "" Then
                        Return "(none)"
                    Else
                        Return lstLines(0)
                    End If
                End If

                Return "(none)"
            End Function
        End Class

#End Region

    End Class
    ''' <summary>
    ''' Interferer counterpart of gInputDataVictim. It has an extra Emiss wrapper for the emission
    ''' and no analysis frequency; ConstructResult takes the frequency from the victim side. Routing
    ''' by parent name works the same way, with 'Emiss' added, and its serialization keys are
    ''' numbered independently of the victim's.
    ''' </summary>
    <Serializable()> _
    Public Class gInputDataInterferer
        Implements System.Runtime.Serialization.ISerializable

#Region "gUpdate"

#Region "Notice"

        <Category("Interferer Data")>
        <DisplayName("Network Parameters")>
        <Description("Victim Network Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Notice As gNoticeData

#End Region
#Region "Beam"

        <Category("Interferer Data")>
        <DisplayName("Beam Parameters")>
        <Description("Victim Beam Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Beam As gBeamData

#End Region
#Region "Group"

        <Category("Interferer Data")>
        <DisplayName("Group Parameters")>
        <Description("Group Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Group As gGroupData

#End Region
#Region "Emission"

        <Category("Interferer Data")>
        <DisplayName("Emission Parameters")>
        <Description("Interferer Emission Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Emiss As gEmissionData

#End Region

#End Region

#Region "Freq"

        <Category("Interferer Data")>
        <DisplayName("Frequency Range")>
        <Description("Frequency data.")>
        <Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(FrequencyConverter))>
        Public Property FreqData As Frequencies
        ''' <summary>
        ''' Unlike on the victim side, this default is public.
        ''' </summary>
        Public FreqData_Default As Frequencies
        Private Function ShouldSerializeFreqData() As Boolean
            ' Returns True when the list equals its default, which leaves the interferer reset
            ' item disabled.
            Return FreqData.Equals(FreqData_Default)
        End Function
        Private Sub ResetFreqData()
            Me.FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If (TypeOf objValue Is Frequencies) Then
                Return True
            Else
                MessageBox(Nothing, "frmAppendix8_Bi.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

#End Region
#Region "Note"

        <Category("Interferer Data")>
        <DisplayName("Note")>
        <Description("Note - provides a place to create notes associated with this data.")>
        <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(NoteConverter))>
        Public Property Note As String
        Private Note_Default As String
        Private Function ShouldSerializeNote() As Boolean
            Return Note = Note_Default
        End Function
        Private Sub ResetNote()
            Me.Note = Note_Default
        End Sub
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function

#End Region

        ''' <summary>
        ''' Empty interferer with the same single 3400–4200 MHz default range as the victim.
        ''' </summary>
        Public Sub New()
            Notice = New gNoticeData(New cNoticeData)
            Beam = New gBeamData(New cBeamData)
            Group = New gGroupData(New cGroupData)
            Emiss = New gEmissionData(New cEmissionData)

            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            FreqData_Default = FreqData.Clone()
        End Sub
        ''' <summary>
        ''' Clones the interferer's emission together with its parent group, beam and notice. As on
        ''' the victim side, the beam copy has its Diagrams cleared, and the holder carries them as
        ''' iGSO.
        ''' </summary>
        Public Sub New(obj As ResultCaseII)
            Dim newNoticeData As cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim newBeamData As cBeamData = obj.iEmiss.Parent.Parent.Clone()
            newBeamData.Diagrams = Nothing
            Dim newGroupData As cGroupData = obj.iEmiss.Parent.Clone()
            Dim newEmissData As cEmissionData = obj.iEmiss.Clone()

            Notice = New gNoticeData(newNoticeData)
            Beam = New gBeamData(newBeamData)
            Group = New gGroupData(newGroupData)
            Emiss = New gEmissionData(newEmissData)

            FreqData = newGroupData.Freq.Clone()
            FreqData_Default = newGroupData.Freq.Clone()
        End Sub

        ''' <summary>
        ''' Hides more rows than the victim side, including beam gain, group noise and several
        ''' emission power fields. ConstructResult reads the transmit gain from iGSO and the PSD
        ''' from MaxPSD, which stays visible.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False

            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showGain = False
            Beam.showIsSteerable = False

            Group.showNoise = False
            Group.showSANumber = False
            Group.showPolarisationAngle = False

            Emiss.showPSDoverBW = False
            Emiss.showPSDoverNBW = False
            Emiss.showCN = False
            Emiss.showNecessaryBW = False
            Emiss.showMaxPower = False
            Emiss.showMinPower = False
            Emiss.showEmissionType = False
        End Sub
        ''' <summary>
        ''' Same copy rules as the victim Clone, with the extra Emiss wrapper and without the
        ''' frequency fields.
        ''' </summary>
        Public Function Clone() As gInputDataInterferer
            Dim obj As New gInputDataInterferer

            With obj
                .Notice = Notice.Clone()
                .Beam = Beam.Clone()
                .Group = Group.Clone()
                .Emiss = Emiss.Clone()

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

                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With

            Return obj
        End Function
        ''' <summary>
        ''' Merges the Notice, Beam, Group and Emiss keyword lists with prefix 'I'. When keys clash,
        ''' the first source in that order wins.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim dict As New Dictionary(Of String, String)

            For Each kvPair In Notice.ReportVariables("I")
                If dict.ContainsKey(kvPair.Key) = False Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next
            For Each kvPair In Beam.ReportVariables("I")
                If dict.ContainsKey(kvPair.Key) = False Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next
            For Each kvPair In Group.ReportVariables("I")
                If dict.ContainsKey(kvPair.Key) = False Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next
            For Each kvPair In Emiss.ReportVariables("I")
                If dict.ContainsKey(kvPair.Key) = False Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next

            Return dict
        End Function

        ''' <summary>
        ''' Same routing as the victim ValidateUpdate, with Emiss changes passed to gEmissionData.
        ''' Top-level rows have rules only for FreqData and Note.
        ''' </summary>
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            Dim label As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If

            Dim objValue = obj.ChangedItem.Value

            Dim blnValidated As Boolean = False
            Select Case parentLabel
                Case "Notice"
                    If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
                        blnValidated = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                    Return blnValidated
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
                        blnValidated = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                    Return blnValidated
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
                        blnValidated = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                    Return blnValidated

                ' Emission changes validate through the emission wrapper. A non-matching parent
                ' value returns False without a message.
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is gEmissionData Then
                        blnValidated = DirectCast(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                    End If
                    Return blnValidated
                Case ""
                    Select Case label
                        Case "FreqData"
                            blnValidated = ValidateUpdateFreqData(objValue)
                        Case "Note"
                            blnValidated = Me.ValidateUpdateNote(objValue)
                        Case Else
                            If MessageBox(Nothing, "frmAppendix8_Bi.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim strSubject As String = "ZendaDor Support Request"
                                Dim strMessage As String = "Error Message: frmAppendix8_Bi.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                ContactSupport(strSubject, strMessage)
                            End If
                            blnValidated = False
                    End Select

                    If Not blnValidated Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                    Return blnValidated
                Case Else
                    If MessageBox(Nothing, "frmAppendix8_Bi.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strMessage As String = "Error Message: frmAppendix8_Bi.gInputDataInterferer.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        ContactSupport(strSubject, strMessage)
                    End If

                    'cannot find the selected property
                    Return False
            End Select
        End Function
        ''' <summary>
        ''' There is no Freq row here, so only the three wrappers are told which row is selected.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gBeamData Then
                Me.Beam.UpdateSelected(obj)
            Else
                Me.Beam.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gGroupData Then
                Me.Group.UpdateSelected(obj)
            Else
                Me.Group.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gEmissionData Then
                Me.Emiss.UpdateSelected(obj)
            Else
                Me.Emiss.UpdateSelected(Nothing)
            End If
        End Sub
        ''' <summary>
        ''' MaxPSD under Emiss counts because ConstructResult passes it into the Result. Top-level
        ''' rows reach Case Else and end at Return False.
        ''' </summary>
        Public Function RequiresUpdate(obj As GridItem) As Boolean
            Dim label As String = obj.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    Select Case label
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case "Beam"

                Case "Group"
                    Select Case label
                        Case "Polarisation"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case "Emiss"
                    Select Case label
                        Case "MaxPSD"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case Else
                    Select Case label
                        Case "FreqData"

                        Case "Note"

                    End Select
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Same labelling as on the victim side, using 'Interferer'. OrbitalPosition under Notice
        ''' again returns empty, and MoveInterfererOrbitalPosition records its own entry.
        ''' </summary>
        Public Function UndoLabel(obj As GridItem, preFix As String) As String
            Dim label As String = obj.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    If label <> "OrbitalPosition" Then
                        If TypeOf obj.Parent.Value Is gNoticeData Then
                            Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(label)
                        End If
                    End If
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then
                        Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(label)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then
                        Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(label)
                    End If
                Case "Emiss"
                    If TypeOf obj.Parent.Value Is gEmissionData Then
                        Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gEmissionData).PropertyName(label)
                    End If
                Case ""
                    Select Case label
                        Case "FreqData"
                            Return preFix & " Interferer Frequency Data"
                        Case "Note"
                            Return preFix & " Interferer Note"
                    End Select
            End Select

            Return ""
        End Function
        ''' <summary>
        ''' Picks the owning object the same way as the victim version, with Emiss added.
        ''' </summary>
        Public Function ShouldSerializeValue(obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim parentLabel As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                    parentLabel = obj.Parent.PropertyDescriptor.Name
                End If

                Select Case parentLabel
                    Case "Notice"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Group)
                    Case "Emiss"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me.Emiss)
                    Case ""
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                    Case Else
                        'keep default
                End Select
            End If

            Return True
        End Function
        ''' <summary>
        ''' Default text for the interferer reset menu item. Nested rows ask their wrapper.
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            Dim label As String = obj.PropertyDescriptor.Name
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    Return Me.Notice.ResetValueString(obj)
                Case "Beam"
                    Return Me.Beam.ResetValueString(obj)
                Case "Group"
                    Return Me.Group.ResetValueString(obj)
                Case "Emiss"
                    Return Me.Emiss.ResetValueString(obj)
                Case ""
                    Select Case obj.PropertyDescriptor.Name
                        Case "FreqData"
                            Return (New FrequencyConverter).ConvertToString(Me.FreqData_Default)
                        Case "Note"
                            Return (New NoteConverter).ConvertToString(Me.Note_Default)
                    End Select
            End Select

            Return ""
        End Function
        ''' <summary>
        ''' Resets through the descriptor on the owning object, so the owner's Reset method runs.
        ''' </summary>
        Public Sub ResetValue(obj As GridItem)
            Dim parentLabel As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                parentLabel = obj.Parent.PropertyDescriptor.Name
            End If

            Select Case parentLabel
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Me.Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Me.Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Me.Group)
                Case "Emiss"
                    obj.PropertyDescriptor.ResetValue(Me.Emiss)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub
        ''' <summary>
        ''' Same forwarding as the victim side. The form binds MoveInterfererOrbitalPosition to the
        ''' relayed event.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        Public Sub RemoveEventHandlers()
            RemoveHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        <NonSerialized()>
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, e As gNoticeData.MoveEventArgs)
            Me.OnMoveOrbitalPositionRoutine(e)
        End Sub

#Region "ISerialized Constructors"

        ''' <summary>
        ''' Keys '5' and '6' here hold the frequency list and the note; they pair only with this
        ''' class's GetObjectData.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            Notice = DirectCast(info.GetValue("1", GetType(gNoticeData)), gNoticeData)
            Beam = DirectCast(info.GetValue("2", GetType(gBeamData)), gBeamData)
            Group = DirectCast(info.GetValue("3", GetType(gGroupData)), gGroupData)
            Emiss = DirectCast(info.GetValue("4", GetType(gEmissionData)), gEmissionData)

            FreqData = DirectCast(info.GetValue("5", GetType(Frequencies)), Frequencies)
            FreqData_Default = DirectCast(info.GetValue("5d", GetType(Frequencies)), Frequencies)

            Note = DirectCast(info.GetValue("6", GetType(String)), String)
            Note_Default = DirectCast(info.GetValue("6d", GetType(String)), String)
        End Sub
        ''' <summary>
        ''' Must stay in step with the constructor above, key by key.
        ''' </summary>
        Public Overridable Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)

            info.AddValue("5", FreqData)
            info.AddValue("5d", FreqData_Default)

            info.AddValue("6", Note)
            info.AddValue("6d", Note_Default)
        End Sub
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overloads Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection
                If TypeOf value Is gUpdateView Then
                    DirectCast(value, gUpdateView).UpdateView()
                End If

                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class
        Public Class NoteConverter
            Inherits TypeConverter

            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If destinationType Is GetType(System.String) AndAlso TypeOf value Is String Then
                    Dim lstLines As List(Of String) = Split(CType(value, String), vbCrLf).ToList

                    If lstLines Is Nothing OrElse lstLines.Count = 0 Then
                        Return "(none)"
                    ElseIf lstLines(0) = "" Then
                        Return "(none)"
                    Else
                        Return lstLines(0)
                    End If
                End If

                Return "(none)"
            End Function
        End Class

#End Region

    End Class

    ''' <summary>
    ''' Read-only view of a Result for pgResult. T and ΔT/T are rounded to two places, and DeltaT
    ''' expands into the link terms. The unrounded Result is kept so ReportVariables can output both
    ''' rounded and full-precision values.
    ''' </summary>
    <Serializable()> _
    Public Class gResult
        Public Sub New()

        End Sub
        Public Sub New(_obj As Result, freq As Single)
            result = _obj
            DeltaT = New gDeltaT(_obj, freq)

            ' Rounded to two places, so 290.456 K shows as 290.46.
            T = Math.Round(result.T, 2)
            DToverT = Math.Round(result.DeltaToverT, 2)
        End Sub

        <Category("Result")>
        <DisplayName("ΔT")>
        <Description("ΔT (K)")>
        <[ReadOnly](True)>
        <TypeConverter(GetType(gExpandableObjectConverter))>
        Public Property DeltaT As gDeltaT
        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("Noise Temperature")>
        <Description("Noise Temperature (K)")>
        Public Property T As Single 'K
        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("ΔT/T")>
        <Description("ΔT/T (%)")>
        Public Property DToverT As Single '%

        Private result As Result

        ''' <summary>
        ''' Pairs each rounded display value with its full-precision counterpart under a key ending
        ''' in FULL. Values shown in dB are rebuilt from the linear result: DELTATDBFULL is
        ''' 10·log10(DeltaT), so a DeltaT of 100 gives 20. EIRPDFULL adds PSD and transmit gain as
        ''' dB values. POLISOFACTOR is the raw factor, and POLISO is its dB form.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Return New Dictionary(Of String, String) From {{"DELTAT", DeltaT.ToString()},
                                                           {"DELTATFULL", result.DeltaT.ToString()},
                                                           {"DELTATDB", DeltaT.DeltaT.ToString()},
                                                           {"DELTATDBFULL", (10 * Math.Log10(result.DeltaT)).ToString()},
                                                           {"DELTATOVERT", DToverT.ToString()},
                                                           {"DELTATOVERTFULL", result.DeltaToverT.ToString()},
                                                           {"EIRPD", DeltaT.TransmitEIRPd.ToString()},
                                                           {"EIRPDFULL", (result.iPSD + result.iTransmitGain).ToString()},
                                                           {"TRANSMITGAIN", DeltaT.TransmitEIRPd.TransmitGain.ToString()},
                                                           {"TRANSMITGAINFULL", result.iTransmitGain.ToString()},
                                                           {"FSL", DeltaT.FSL.ToString()},
                                                           {"FSLFULL", result.FSL.ToString()},
                                                           {"PATHLENGTH", DeltaT.FSL.PathLength.ToString()},
                                                           {"PATHLENGTHFULL", result.PathLength.ToString()},
                                                           {"RECEIVEGAIN", DeltaT.ReceiveGain.ToString()},
                                                           {"RECEIVEGAINFULL", result.vReceiveGain.ToString()},
                                                           {"POLISO", DeltaT.PolIsolation.ToString()},
                                                           {"POLISOFACTOR", result.polIsolation.ToString()},
                                                           {"K", DeltaT.k.ToString()}}
        End Function

        ''' <summary>
        ''' Expandable converter that also reports it can convert from strings, used for the
        ''' result's expandable rows.
        ''' </summary>
        Public Class gExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
                If sourceType Is GetType(String) Then
                    Return True
                Else
                    Return MyBase.CanConvertFrom(context, sourceType)
                End If
            End Function
        End Class

        ''' <summary>
        ''' Breaks ΔT down into EIRP density, free space loss, receive gain, polarisation isolation
        ''' and k. Each value is rounded to two decimals, and linear quantities are turned into dB
        ''' with 10·log10.
        ''' </summary>
        <Serializable()> _
        Public Class gDeltaT
            ''' <summary>
            ''' The node text is the linear ΔT rounded, so 123.456 shows as 123.46, while the DeltaT
            ''' row below holds the dB value.
            ''' </summary>
            Public Overrides Function toString() As String
                Return Math.Round(result.DeltaT, 2).ToString()
            End Function
            Public Sub New(_result As Result, _freq As Single)
                result = _result

                TransmitEIRPd = New dEIRPd()
                TransmitEIRPd.TransmitPSD = Math.Round(result.iPSD, 2)
                TransmitEIRPd.TransmitGain = Math.Round(result.iTransmitGain, 2)

                FSL = New dFSL()
                FSL.PathLength = Math.Round(result.PathLength, 2)
                ' The analysis frequency is passed through as given and is not rounded.
                FSL.Frequency = _freq
                FSL.FSL = Math.Round(result.FSL, 2)

                ReceiveGain = Math.Round(result.vReceiveGain, 2)

                ' k is read from a shared member of Result and converted to dB.
                k = Math.Round(10 * Math.Log10(Coordination.Appendix8.Result.k), 2)
                ' If the stored factor is 1, as passed when polarisation is off, this row shows 0
                ' dB.
                PolIsolation = Math.Round(10 * Math.Log10(result.polIsolation), 2)
                ' A ΔT of zero makes Math.Log10 return negative infinity, which this row then
                ' shows.
                DeltaT = Math.Round(10 * Math.Log10(_result.DeltaT), 2)
            End Sub

            Private result As Result

            <DisplayName("Downlink EIRPd")>
            <[ReadOnly](True)>
            <Description("Downlink EIRP Density (dBW/Hz).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property TransmitEIRPd As dEIRPd
            ''' <summary>
            ''' Expands into transmit PSD and gain. The node text is their sum, so -40.25 and 30.5
            ''' show as -9.75.
            ''' </summary>
            <Serializable()> _
            Public Class dEIRPd
                <DisplayName("Transmit PSD")>
                <[ReadOnly](True)>
                <Description("Downlink transmit psd (dBW/Hz).")>
                Public Property TransmitPSD As Single
                <DisplayName("Transmit Gain")>
                <[ReadOnly](True)>
                <Description("Interferer gain in the direction of the GSO at the victim orbital location (dBi).")>
                Public Property TransmitGain As Single

                Public Overrides Function toString() As String
                    Return Math.Round(TransmitPSD + TransmitGain, 2).ToString
                End Function
            End Class

            <DisplayName("Free Space Loss")>
            <[ReadOnly](True)>
            <Description("Free Space Loss (dB).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property FSL As dFSL
            ''' <summary>
            ''' Expands into path length and frequency, while the node text shows the loss itself.
            ''' </summary>
            <Serializable()> _
            Public Class dFSL
                <DisplayName("Path Length")>
                <[ReadOnly](True)>
                <Description("Path Length (km).")>
                Public Property PathLength As Single
                <DisplayName("Frequency")>
                <[ReadOnly](True)>
                <Description("Frequency (MHz).")>
                Public Property Frequency As Single
                ''' <summary>
                ''' A public field, not a property, so the grid does not list it as a row. It
                ''' appears only as the node text through toString.
                ''' </summary>
                Public FSL As Single

                Public Overrides Function toString() As String
                    Return FSL.ToString
                End Function
            End Class

            <DisplayName("Receive Gain")>
            <[ReadOnly](True)>
            <Description("Victim gain in the direction of the GSO at the interferer orbital location (dBi).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property ReceiveGain As Single
            <DisplayName("Polarisation Isolation")>
            <[ReadOnly](True)>
            <Description("Polarisation Isolation (dB).")>
            Public Property PolIsolation As Single

            <DisplayName("k")>
            <[ReadOnly](True)>
            <Description("The Boltzmann constant.")>
            Public Property k As Single

            <DisplayName("ΔT")>
            <[ReadOnly](True)>
            <Description("ΔT (dB)")>
            Public Property DeltaT As Single
        End Class
    End Class

    ''' <summary>
    ''' Binds the form to an InitObject. With the AP8 module available, it shows the working panel,
    ''' loads saved layout settings, restores the toggles and panel layout from the flags, draws the
    ''' frequency plot, restores or captures the beam viewer state, and binds the data through
    ''' DisplayData before unlocking. Without the licence, the compatibility panel shows with a
    ''' refresh button and the form stays locked. A non-InitObject argument shows a message without
    ''' the button.
    ''' </summary>
    Public Sub Initialize(obj As Object) Implements frmDockInterface.Initialize
        If TypeOf obj Is InitObject Then
            ' objInit is kept even when unlicensed, so the refresh button and UpdateLicence can
            ' retry with the same state.
            objInit = obj

            If Main.MODULE_AP8.Available Then
                splitCompatibility.Panel2Collapsed = False
                splitCompatibility.Panel1Collapsed = True

                Main.APP_SETTINGS.LoadFormSettings(Me, Name, False)
                If Me.settingsForm IsNot Nothing Then
                    Me.settingsForm.LoadFormSettings(Me, "", False)
                End If

                toolShowInput.Checked = objInit.blnShowInput
                toolShowResult.Checked = objInit.blnShowResult
                toolShowBeam.Checked = objInit.blnShowBeam
                toolShowFreq.Checked = objInit.blnShowFreq

                ' The polarisation button follows the data, not a form setting.
                toolUsePolarisation.Checked = objInit.currentData.blnUsePolarisation

                ' A side of splitMain collapses only when both of its panels are off. With input
                ' off and result on, the left side stays visible and shows only the result panel.
                splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                splitMain.Panel2Collapsed = Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked

                splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                splitRight.Panel2Collapsed = Not toolShowFreq.Checked

                ' The whole split is hidden when all four toggles are off.
                splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                ShowFreqData(objInit.currentData, freqPlot)

                ' On a first show there is no saved viewer state yet, so one is taken from the
                ' viewer before it is initialized with it.
                If objInit.cBeamData Is Nothing Then
                    objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
                End If

                cBeamDataViewer.Initialize(objInit.cBeamData)

                'call data display
                DisplayData()

                'lift lock
                Me.IsLocked = False
                Me.IsInitialized = True
            Else
                Me.lblCompatibility.Text = "You do not have a valid licence to view this Appendix 8 data. Please check your licence details in the options."
                Me.btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False
                splitCompatibility.Panel2Collapsed = True

                'put lock on
                Me.IsLocked = True
            End If
        Else
            Me.lblCompatibility.Text = "The initialization object associated with this database browser was not valid."
            Me.btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub
    ''' <summary>
    ''' Captures the beam viewer state into objInit before returning it, but only after a successful
    ''' Initialize. Otherwise the earlier capture, or Nothing, is kept.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If Me.IsInitialized Then
            objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If

        Return objInit
    End Function
    ''' <summary>
    ''' IsLocked equal to the availability flag means the form is in the wrong state: locked while
    ''' licensed, or unlocked while not. Running Initialize again with the saved state switches it
    ''' over. When the two differ, nothing happens.
    ''' </summary>
    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim blnAvailable As Boolean = Main.MODULE_AP8.Available

        If Me.IsLocked = blnAvailable Then
            'if isLocked is opposite to the blnAvailable then re-initialize
            Initialize(SaveData)
        End If
    End Sub

    ''' <summary>
    ''' Set by Initialize, and read by almost every handler below.
    ''' </summary>
    Private objInit As InitObject
    ''' <summary>
    ''' Snapshot of currentData taken after the last recorded change. It becomes the undo entry for
    ''' the next grid edit, so every path that commits a change must refresh it.
    ''' </summary>
    Private prevData As InputDataHolder



#Region "Miscellaneous"

    ''' <summary>
    ''' Turns a holder into a Result, or returns Nothing with strError set. It checks in order:
    ''' analysis frequency, geocentric separation between the notices, interferer MaxPSD, victim
    ''' noise, interferer AG/GSO, victim AG/GSO, then the two gains, and each failure has its own
    ''' message. The victim gain is read at the interferer's orbital position and the interferer
    ''' gain at the victim's. Path length comes from the separation, and free space loss from the
    ''' frequency and that path.
    ''' </summary>
    Public Shared Function ConstructResult(obj As InputDataHolder, ByRef strError As String) As Result
        Dim vNotice As cNoticeData = Nothing
        Dim vBeam As cBeamData = Nothing
        Dim vGroup As cGroupData = Nothing
        ' Works on freshly built network objects, so the checks below never change the grid
        ' wrappers.
        obj.ToVData(vNotice, vBeam, vGroup)

        Dim iNotice As cNoticeData = Nothing
        Dim iBeam As cBeamData = Nothing
        Dim iGroup As cGroupData = Nothing
        Dim iEmiss As cEmissionData = Nothing
        obj.ToIData(iNotice, iBeam, iGroup, iEmiss)

        'get polarisation isolation
        Dim polIso As Single = 1
        ' The factor stays at 1 unless polarisation is enabled for this holder.
        If obj.blnUsePolarisation Then
            polIso = AP8_PolarisationIsolation(vGroup, iGroup)
        End If

        With obj
            If .vData.Freq_Value.HasValue Then
                Dim vOrbitalSeparation As Single? = vNotice.CalculateGeoCentricAngle(iNotice)
                If vOrbitalSeparation.HasValue Then
                    If iEmiss.MaxPSD.HasValue Then
                        If vGroup.Noise.HasValue Then
                            If obj.iGSO IsNot Nothing AndAlso obj.iGSO.AGGSO IsNot Nothing Then
                                If obj.vGSO IsNot Nothing AndAlso obj.vGSO.AGGSO IsNot Nothing Then

                                    ' Both orbital positions are read as values here, so each
                                    ' notice must carry an orbital position.
                                    Dim vReceiveGain As Single? = obj.vGSO.AGGSO.GainGSO(iNotice.OrbitalPosition.Value)
                                    If Not vReceiveGain.HasValue Then
                                        strError = "No Victim AG/GSO gain value found at interferer orbital position."
                                        Return Nothing
                                    End If
                                    Dim iTransmitGain As Single? = obj.iGSO.AGGSO.GainGSO(vNotice.OrbitalPosition.Value)
                                    If Not iTransmitGain.HasValue Then
                                        strError = "No Interferer AG/GSO gain value found at victim orbital position."
                                        Return Nothing
                                    End If

                                    ' Path length derives from the geocentric angle alone, and the
                                    ' loss from the victim analysis frequency in MHz together with
                                    ' that length.
                                    Dim pathLength As Single = AP8_DistanceSattoSat(vOrbitalSeparation.Value)
                                    Dim fsl As Single = AP8_FreeSpaceLoss(.vData.Freq_Value.Value, pathLength)

                                    ' The victim noise temperature is narrowed to Single for the
                                    ' Result.
                                    Return New Result(iEmiss.MaxPSD.Value, iTransmitGain.Value, vReceiveGain.Value, 0, fsl, pathLength, CSng(vGroup.Noise.Value), polIso, False)
                                Else
                                    strError = "Victim AG/GSO Data is not defined."
                                End If
                            Else
                                strError = "Interferer AG/GSO Data is not defined."
                            End If
                        Else
                            strError = "Victim Group has no Noise Temperature."
                        End If
                    Else
                        strError = "Interferer Emission has no maximum PSD."
                    End If
                Else
                    strError = "Unable to calculate geocentric orbital separation."
                End If
            Else
                strError = "No frequency value specified."
            End If
        End With

        ' Reached only when one of the checks above has set strError.
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the report keyword dictionary. It adds beam and frequency plot images at three sizes,
    ''' then victim, interferer and calculation keywords, then FREQUENCY, VNOTE and INOTE. Earlier
    ''' entries win on duplicate keys, but the final three use Add, which throws if a source already
    ''' produced the key. Being Shared, it needs no form instance.
    ''' </summary>
    Public Shared Function ConstructLocalVariables(obj As InputDataHolder, Optional cBeamDataViewer As ctrlBeamDataViewer = Nothing, Optional cFreqPlotViewer As ctrlFreqPlotViewer = Nothing) As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)

        Dim blnOwnBeamViewer As Boolean = False
        ' Without a viewer, a temporary one is created, filled from the holder, rendered and
        ' disposed. A viewer passed in by the caller is used as is and left open.
        If cBeamDataViewer Is Nothing Then
            cBeamDataViewer = New ctrlBeamDataViewer()
            blnOwnBeamViewer = True
            cBeamDataViewer.Initialize(Nothing)
            InitializeBeamData(obj, cBeamDataViewer)
            cBeamDataViewer.RefreshDisplay(True)
        End If

        ' Each image is given a pixel size and a second size fifteen times larger in each
        ' dimension, so 650 px becomes 9750 and 325 becomes 4875.
        dict.Add("IMAGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(650, 650), 9750, 9750, True))
        dict.Add("IMAGESMALL", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(325, 325), 4875, 4875, True))
        dict.Add("IMAGELARGE", ToRTFImageString(cBeamDataViewer.beamViewer.ToImage(1300, 1300), 19500, 19500, True))
        If blnOwnBeamViewer Then
            cBeamDataViewer.Dispose()
        End If

        Dim blnOwnFreqPlot As Boolean = False
        If cFreqPlotViewer Is Nothing Then
            cFreqPlotViewer = New ctrlFreqPlotViewer()
            blnOwnFreqPlot = True
            ' A temporary plot is drawn from the holder the same way the form draws its own.
            ShowFreqData(obj, cFreqPlotViewer)
        End If

        dict.Add("FREQPLOT", ToRTFImageString(cFreqPlotViewer.ToImage(650, 300), 9750, 4500, True))
        dict.Add("FREQPLOTSMALL", ToRTFImageString(cFreqPlotViewer.ToImage(325, 200), 4875, 3000, True))
        dict.Add("FREQPLOTLARGE", ToRTFImageString(cFreqPlotViewer.ToImage(1300, 600), 19500, 9000, True))
        If blnOwnFreqPlot Then
            cFreqPlotViewer.Dispose()
        End If

        ' Victim keywords come before interferer keywords, so the victim entry wins if a key
        ' repeats.
        If obj.vData IsNot Nothing Then
            Dim dictVictim As Dictionary(Of String, String) = obj.vData.ReportVariables()
            For Each kvPair As KeyValuePair(Of String, String) In dictVictim
                If Not dict.ContainsKey(kvPair.Key) Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next
        End If

        If obj.iData IsNot Nothing Then
            Dim dictInterferer As Dictionary(Of String, String) = obj.iData.ReportVariables()
            For Each kvPair As KeyValuePair(Of String, String) In dictInterferer
                If Not dict.ContainsKey(kvPair.Key) Then
                    dict.Add(kvPair.Key, kvPair.Value)
                End If
            Next
        End If

        Dim strError As String = ""

        'run calculation
        If obj.vData.Freq_Value.HasValue Then
            ' Result keywords are added only when the calculation succeeds. A failure leaves them
            ' out without any message.
            Dim objResult As Result = ConstructResult(obj, strError)
            If objResult IsNot Nothing AndAlso strError = "" Then
                ' gResult needs the analysis frequency for its free space loss row.
                Dim objG As New gResult(objResult, obj.vData.Freq_Value.Value)
                Dim dictR As Dictionary(Of String, String) = objG.ReportVariables()
                For Each kvPair As KeyValuePair(Of String, String) In dictR
                    If Not dict.ContainsKey(kvPair.Key) Then
                        dict.Add(kvPair.Key, kvPair.Value)
                    End If
                Next
            End If
        End If

        'add extra dispersed variables
        dict.Add("FREQUENCY", obj.vData.Freq_Value.ToString())
        ' An unset analysis frequency makes the FREQUENCY entry above an empty string.
        dict.Add("VNOTE", obj.vData.Note)
        dict.Add("INOTE", obj.iData.Note)

        Return dict
    End Function


#End Region

#Region "Update Data Classes"

    ''' <summary>
    ''' Re-binds the grids, events, result and beam tree to objInit.currentData. Initialize, reset,
    ''' undo and redo all call it, and each of them may have put a different object in currentData.
    ''' prevData is refreshed first, so the next edit's undo entry is the state now displayed.
    ''' </summary>
    Private Sub DisplayData()
        'clone current previous data before any changes are made
        Me.prevData = objInit.currentData.Clone()

        ' Hidden rows must be set each time, because a cloned or restored object may carry
        ' different show flags.
        objInit.currentData.vData.HideFieldsNotNeeded()
        ' Removing before adding keeps a single subscription when the same object is bound again.
        objInit.currentData.vData.RemoveEventHandlers()
        objInit.currentData.vData.AddEventHandlers()
        pgInputVictim.SelectedObject = objInit.currentData.vData
        ' The form-level handler follows the same remove-then-add order, so an orbital move runs
        ' the handler once.
        RemoveHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition
        AddHandler objInit.currentData.vData.MoveOrbitalPositionRoutine, AddressOf MoveVictimOrbitalPosition

        objInit.currentData.iData.HideFieldsNotNeeded()
        objInit.currentData.iData.RemoveEventHandlers()
        objInit.currentData.iData.AddEventHandlers()
        pgInputInterferer.SelectedObject = objInit.currentData.iData
        RemoveHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition
        AddHandler objInit.currentData.iData.MoveOrbitalPositionRoutine, AddressOf MoveInterfererOrbitalPosition

        ' Recomputes the result for the newly bound data and updates the undo and redo buttons.
        UpdateResult() 'removes the result as it is no longer valid
        UpdateToolbar() 'updates the toolbar undo / redo

        'update graph
        If ReInitializeBeamData(objInit.currentData, cBeamDataViewer) Then
            'was able to re-initalize the beam data (no need to regenerate it)
            cBeamDataViewer.RefreshDisplay(False)
        Else
            'need to add the beam data
            InitializeBeamData(objInit.currentData, cBeamDataViewer)
        End If

        ' When there is no saved viewer state yet, the viewer is fully refreshed and its state
        ' captured.
        If Me.objInit.cBeamData Is Nothing Then
            cBeamDataViewer.RefreshDisplay(True)
            Me.objInit.cBeamData = New ctrlBeamDataViewer.SaveData(cBeamDataViewer)
        End If
    End Sub
    ''' <summary>
    ''' Shows either the result grid or a message. A result passed in is used as is. Otherwise
    ''' ConstructResult runs, but only if an analysis frequency exists. A Nothing result with no
    ''' message shows 'No result data'.
    ''' </summary>
    Private Sub UpdateResult(Optional result As Result = Nothing)
        Dim strError As String = ""

        'run calculation
        If Not objInit.currentData.vData.Freq_Value.HasValue Then
            strError = "No frequency value specified."
        ElseIf result Is Nothing Then
            ' strError is filled by ConstructResult when it returns Nothing.
            result = ConstructResult(objInit.currentData, strError)
        End If

        If result Is Nothing OrElse strError <> "" Then
            If strError = "" Then
                Me.lblResultCompatibility.Text = "No result data"
            Else
                Me.lblResultCompatibility.Text = strError
            End If
            Me.splitResult.Panel1Collapsed = False
            Me.splitResult.Panel2Collapsed = True
        Else
            'pass in the result to the property grid control
            Me.splitResult.Panel2Collapsed = False
            Me.splitResult.Panel1Collapsed = True
            ' A fresh gResult is built on each update, so the grid always shows the latest
            ' rounding of the new result.
            pgResult.SelectedObject = New gResult(result, objInit.currentData.vData.Freq_Value.Value)
        End If
    End Sub

#Region "Victim Data"

    ''' <summary>
    ''' Handles the victim's orbital move. It parses the old position and moves the victim branch of
    ''' the beam tree, which is the first child of the root. On success it records an undo entry and
    ''' redraws. e.blnFailed tells the raiser whether the move took effect, and an unparsable old
    ''' position fails at once.
    ''' </summary>
    Private Sub MoveVictimOrbitalPosition(sender As Object, e As gNoticeData.MoveEventArgs)
        Dim sngOrbPos As Single
        If Single.TryParse(e.oldSatPos, sngOrbPos) Then
            'save data in memory
            prevData = objInit.currentData.Clone()

            ' Node(0).Nodes(0) is the 'Victim Data' folder built by InitializeBeamData.
            If GlobalRoutines.PerformMoveOrbitalLocation(Me, Me.cBeamDataViewer.treeData.Nodes(0).Nodes(0), sngOrbPos, e.newSatPos) Then
                AddUndoOperation("Move Victim Orbital Position", prevData)
                cBeamDataViewer.RefreshDisplay(False)
                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub
    ''' <summary>
    ''' Same as the victim move, but on the root's second child, the 'Interferer Data' folder.
    ''' </summary>
    Private Sub MoveInterfererOrbitalPosition(sender As Object, e As gNoticeData.MoveEventArgs)
        Dim sngOrbPos As Single
        If Single.TryParse(e.oldSatPos, sngOrbPos) Then
            'save data in memory
            prevData = objInit.currentData.Clone()

            If GlobalRoutines.PerformMoveOrbitalLocation(Me, Me.cBeamDataViewer.treeData.Nodes(0).Nodes(1), sngOrbPos, e.newSatPos) Then
                AddUndoOperation("Move Interferer Orbital Position", prevData)
                cBeamDataViewer.RefreshDisplay(False)
                e.blnFailed = False
            Else
                e.blnFailed = True
            End If
        Else
            e.blnFailed = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The snapshot is cloned again before storing, so the entry cannot change if the caller later
    ''' changes its object.
    ''' </summary>
    Private Sub AddUndoOperation(strChange As String, obj As InputDataHolder)
        'update Undo/Redo framework
        objInit.AddUndoOperation(strChange, obj.Clone())
        UpdateToolbar()
    End Sub

    ''' <summary>
    ''' Tries to reuse an existing beam tree instead of rebuilding it. It looks for a bGSOData node
    ''' under the victim folder and then under the interferer folder. Returns False if the tree is
    ''' empty or either node is missing, and the caller then rebuilds the tree with
    ''' InitializeBeamData.
    ''' </summary>
    Private Function ReInitializeBeamData(obj As InputDataHolder, cviewer As ctrlBeamDataViewer) As Boolean
        'try to initialize the data 
        If cviewer.treeData.Nodes.Count > 0 Then
            Dim nBeamData As TreeNode = cviewer.treeData.Nodes(0)

            'find victim gso
            Dim nVGSOData As TreeNode = Nothing
            GlobalRoutines.FindChildByType(nBeamData.Nodes(0), GetType(bGSOData), nVGSOData)
            If nVGSOData IsNot Nothing AndAlso TypeOf nVGSOData.Tag Is bGSOData Then
                'update
                Dim vgsoData As bGSOData = DirectCast(nVGSOData.Tag, bGSOData)
                ' Copies the holder's victim data into the tree's object, then makes the holder
                ' use that tree object, so the viewer and the data share one instance afterwards.
                vgsoData.UpdateMe(obj.vGSO)
                obj.vGSO = vgsoData
            Else
                ' If the victim node is found but the interferer node is not, the victim object
                ' has already been swapped in before False is returned.
                Return False
            End If

            'find interferer gso
            Dim nIGSOData As TreeNode = Nothing
            GlobalRoutines.FindChildByType(nBeamData.Nodes(1), GetType(bGSOData), nIGSOData)
            If nIGSOData IsNot Nothing AndAlso TypeOf nIGSOData.Tag Is bGSOData Then
                'update
                Dim igsoData As bGSOData = DirectCast(nIGSOData.Tag, bGSOData)
                igsoData.UpdateMe(obj.iGSO)
                obj.iGSO = igsoData
            Else
                Return False
            End If

            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lets the data change the displayed Freq text first, then refreshes the grid with the same
    ''' row still selected.
    ''' </summary>
    Private Sub UpdateSelectedVictim(obj As GridItem)
        objInit.currentData.vData.UpdateSelected(obj)

        Me.pgInputVictim.RefreshKeepSelection(obj)
    End Sub
    ''' <summary>
    ''' Interferer version; it has no Freq swap, only the wrappers' selection state.
    ''' </summary>
    Private Sub UpdateSelectedInterferer(obj As GridItem)
        objInit.currentData.iData.UpdateSelected(obj)

        Me.pgInputInterferer.RefreshKeepSelection(obj)
    End Sub
    ''' <summary>
    ''' Redraws the frequency plot. Victim ranges become uplink transponders in the first diagram,
    ''' and interferer ranges become downlink transponders in the second. The order matters:
    ''' freqPlot_SelectedObjectChanged reads Data(0) as victim and Data(1) as interferer, and the
    ''' overlap marker joins diagrams 0 and 1. Ranges equal to those in assData get the highlight
    ''' fill, and all others the neutral fill.
    ''' </summary>
    Private Shared Sub ShowFreqData(obj As InputDataHolder, cFreqPlotViewer As ctrlFreqPlotViewer)
        cFreqPlotViewer.Clear()

        Dim vTransponders As New List(Of ctrlFreqPlot.Transponder)
        For Each freqData In obj.vData.FreqData.Data
            Dim transponder As New ctrlFreqPlot.Transponder()
            transponder.Direction = ITUAPI.GIMS.Direction.Uplink
            transponder.Data = freqData

            If obj.assData IsNot Nothing AndAlso freqData.Equals(obj.assData.vFreq) Then
                transponder.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                transponder.brushFillColor = Color.FromArgb(220, 220, 220)
            End If

            vTransponders.Add(transponder)
        Next
        Dim vDiagram As New ctrlFreqPlot.Diagram("Victim Frequency Data", vTransponders)

        Dim iTransponders As New List(Of ctrlFreqPlot.Transponder)
        For Each freqData In obj.iData.FreqData.Data
            Dim transponder As New ctrlFreqPlot.Transponder()
            transponder.Direction = ITUAPI.GIMS.Direction.Downlink
            transponder.Data = freqData

            If obj.assData IsNot Nothing AndAlso freqData.Equals(obj.assData.iFreq) Then
                transponder.brushFillColor = Color.FromArgb(255, 170, 170)
            Else
                transponder.brushFillColor = Color.FromArgb(220, 220, 220)
            End If

            iTransponders.Add(transponder)
        Next
        Dim iDiagram As New ctrlFreqPlot.Diagram("Interferer Frequency Data", iTransponders)

        cFreqPlotViewer.AddData(vDiagram)
        cFreqPlotViewer.AddData(iDiagram)

        ' The overlap marker is added only when both assData and its overlap are set.
        If obj.assData IsNot Nothing AndAlso obj.assData.overlap IsNot Nothing Then
            cFreqPlotViewer.Overlaps.Add(New ctrlFreqPlot.Overlap(0, 1, obj.assData.overlap))
        End If

        ' The view is reset so the new ranges are fully visible.
        cFreqPlotViewer.ResetView()
    End Sub
    ''' <summary>
    ''' Rebuilds the beam tree: root 'Beam Data', child 0 'Victim Data' holding vGSO, and child 1
    ''' 'Interferer Data' holding iGSO. ReInitializeBeamData and the move handlers find the GSO
    ''' nodes by these positions. Both GSO objects must be set. They are given fixed names and
    ''' colours and marked as neither removable nor undoable within the viewer.
    ''' </summary>
    Private Shared Sub InitializeBeamData(obj As InputDataHolder, cViewer As ctrlBeamDataViewer)
        Dim vBeamList As New List(Of TreeNode)

        Dim nBeamData As New bFolderData("Beam Data")
        Dim nBeams As TreeNode = nBeamData.ToNode(cViewer)

        Dim nVData As New bFolderData("Victim Data")
        Dim nVBeams As TreeNode = nVData.ToNode(cViewer)

        obj.vGSO.AllowUndoRedo = False
        obj.vGSO.AllowRemove = False
        obj.vGSO.DiagramName = "Victim AG/GSO"
        obj.vGSO.DiagramColor = Color.DarkGreen
        Dim nVGSOBeam As TreeNode = obj.vGSO.ToNode(cViewer)
        nVBeams.Nodes.Add(nVGSOBeam)

        Dim nIData As New bFolderData("Interferer Data")
        Dim nIBeams As TreeNode = nIData.ToNode(cViewer)

        obj.iGSO.AllowUndoRedo = False
        obj.iGSO.AllowRemove = False
        obj.iGSO.DiagramName = "Interferer AG/GSO"
        obj.iGSO.DiagramColor = Color.Red
        Dim nIGSOBeam As TreeNode = obj.iGSO.ToNode(cViewer)
        nIBeams.Nodes.Add(nIGSOBeam)

        nBeams.Nodes.Add(nVBeams)
        nBeams.Nodes.Add(nIBeams)

        nBeams.ExpandAll()

        vBeamList.Add(nBeams)

        ' Existing nodes are replaced, and the root is selected.
        cViewer.treeData.Nodes.Clear()
        If vBeamList.Count > 0 Then
            cViewer.treeData.Nodes.AddRange(vBeamList.ToArray())
            cViewer.treeData.SelectedNode = cViewer.treeData.Nodes(0)
        End If
    End Sub

#End Region

#Region "frm Input Controls"

    ''' <summary>
    ''' Passing Nothing clears each grid's selection state, so Freq shows its number rather than an
    ''' expression when the form closes.
    ''' </summary>
    Private Sub frm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UpdateSelectedVictim(Nothing)
        UpdateSelectedInterferer(Nothing)
    End Sub

#Region "Victim"

    ''' <summary>
    ''' Entering the grid re-applies the current row, so an expression in Freq becomes visible
    ''' again.
    ''' </summary>
    Private Sub pgInputVictim_Enter(sender As Object, e As System.EventArgs) Handles pgInputVictim.Enter
        UpdateSelectedVictim(Me.pgInputVictim.SelectedGridItem)
    End Sub
    ''' <summary>
    ''' Leaving the grid switches Freq back to its number.
    ''' </summary>
    Private Sub pgInputVictim_Leave(sender As Object, e As System.EventArgs) Handles pgInputVictim.Leave
        UpdateSelectedVictim(Nothing)
    End Sub
    Private Sub pgInputVictim_SelectedGridItemChanged(sender As Object, e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputVictim.SelectedGridItemChanged
        UpdateSelectedVictim(Me.pgInputVictim.SelectedGridItem)
    End Sub
    ''' <summary>
    ''' Runs after the grid has written the new value. A valid change adds an undo entry holding
    ''' prevData, the state before this edit, and redraws the plot if FreqData changed. It then
    ''' takes a new prevData, refreshes, and recomputes the result when RequiresUpdate says so. A
    ''' rejected change adds nothing.
    ''' </summary>
    Private Sub pgInputVictim_PropertyValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) _
        Handles pgInputVictim.PropertyValueChanged

        If TypeOf sender Is PropertyGrid AndAlso TypeOf DirectCast(sender, PropertyGrid).SelectedObject Is gInputDataVictim Then
            Dim obj As gInputDataVictim = DirectCast(CType(sender, PropertyGrid).SelectedObject, gInputDataVictim)

            If obj.ValidateUpdate(e) Then

                ' An empty label, such as for the orbital position, adds no undo entry here.
                Dim strLabel = obj.UndoLabel(e.ChangedItem, "Modify")
                If strLabel <> "" Then
                    objInit.AddUndoOperation(strLabel, prevData)
                End If

                Dim label As String = e.ChangedItem.PropertyDescriptor.Name
                Dim parentLabel As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                    parentLabel = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If
                Select Case parentLabel
                    Case "Notice"
                        'do nothing - no effect on diagram
                    Case "Beam"
                        'do nothing - no effect on diagram
                    Case "Group"
                        'do nothing - no effect on diagram
                    Case ""
                        'no parent
                        Select Case label
                            Case "FreqData"
                                ShowFreqData(objInit.currentData, Me.freqPlot)
                        End Select
                    Case Else
                        'undefined
                End Select

                ' The new snapshot must come after the undo entry. Taking it earlier would record
                ' the edited state as the undo point.
                prevData = objInit.currentData.Clone()

                pgInputVictim.Refresh()
                UpdateToolbar()

                If obj.RequiresUpdate(e.ChangedItem) Then
                    UpdateResult()
                End If
            End If
        End If
    End Sub

#End Region

#Region "Interferer"

    Private Sub pgInputInterferer_Enter(sender As Object, e As System.EventArgs) Handles pgInputInterferer.Enter
        UpdateSelectedInterferer(Me.pgInputInterferer.SelectedGridItem)
    End Sub
    Private Sub pgInputInterferer_Leave(sender As Object, e As System.EventArgs) Handles pgInputInterferer.Leave
        UpdateSelectedInterferer(Nothing)
    End Sub
    Private Sub pgInputInterferer_SelectedGridItemChanged(sender As Object, e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles pgInputInterferer.SelectedGridItemChanged
        UpdateSelectedInterferer(Me.pgInputInterferer.SelectedGridItem)
    End Sub
    ''' <summary>
    ''' Same steps as the victim handler, with the Emiss parent treated as having no effect on the
    ''' diagram.
    ''' </summary>
    Private Sub pgInputInterferer_PropertyValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) _
        Handles pgInputInterferer.PropertyValueChanged

        If TypeOf sender Is PropertyGrid AndAlso TypeOf DirectCast(sender, PropertyGrid).SelectedObject Is gInputDataInterferer Then
            Dim obj As gInputDataInterferer = DirectCast(CType(sender, PropertyGrid).SelectedObject, gInputDataInterferer)
            If obj.ValidateUpdate(e) Then
                Dim strLabel = obj.UndoLabel(e.ChangedItem, "Modify")
                If strLabel <> "" Then
                    objInit.AddUndoOperation(strLabel, prevData)
                End If

                Dim label As String = e.ChangedItem.PropertyDescriptor.Name
                Dim parentLabel As String = ""
                If e.ChangedItem.Parent IsNot Nothing AndAlso e.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                    parentLabel = e.ChangedItem.Parent.PropertyDescriptor.Name
                End If
                Select Case parentLabel
                    Case "Notice"
                        'do nothing - no effect on diagram
                    Case "Beam"
                        'do nothing - no effect on diagram
                    Case "Group"
                        'do nothing - no effect on diagram

                    Case "Emiss"
                        'do nothing - no effect on diagram
                    Case ""
                        'no parent
                        Select Case label
                            Case "FreqData"
                                ShowFreqData(objInit.currentData, Me.freqPlot)
                        End Select
                    Case Else
                        'undefined
                End Select

                ' The snapshot is refreshed so the next interferer or victim edit undoes only its
                ' own change.
                prevData = objInit.currentData.Clone()

                pgInputInterferer.Refresh()
                UpdateToolbar()

                If obj.RequiresUpdate(e.ChangedItem) Then
                    UpdateResult()
                End If
            End If
        End If
    End Sub

#End Region

#End Region

#Region "cBeamDataViewer Events"

    ''' <summary>
    ''' The viewer raises this before making its change, so the snapshot taken here is the state
    ''' before the change.
    ''' </summary>
    Private Sub cBeamDataViewer_BeforeObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamDataViewer.BeforeEventArgs) Handles cBeamDataViewer.BeforeObjectChanged
        'add undo operation for changes
        prevData = objInit.currentData.Clone()
        AddUndoOperation(e.strChange, prevData)
    End Sub
    ''' <summary>
    ''' Guarded by IsInitialized, which Initialize sets only after DisplayData has run.
    ''' </summary>
    Private Sub cBeamDataViewer_AfterObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamDataViewer.AfterEventArgs) Handles cBeamDataViewer.AfterObjectChanged
        If Me.IsInitialized Then
            UpdateResult()
        End If
    End Sub

#End Region

#Region "cFreqPlotView Events"

    ''' <summary>
    ''' Picks a new analysis frequency from the plot. For a victim transponder, each interferer
    ''' range that overlaps it forms an AssignmentOverlapData with the intersection. The list is
    ''' sorted with FreqOverlapDataSorterByAssigned, and the first entry becomes assData and
    ''' supplies the frequency. Interferer transponders are handled the same way against victim
    ''' ranges. Selecting the overlap marker takes its frequency but leaves assData unchanged. With
    ''' no overlap, nothing changes and no undo entry is added.
    ''' </summary>
    Private Sub freqPlot_SelectedObjectChanged(ByVal sender As Object, ByVal e As ctrlFreqPlotViewer.SelectEventArgs) Handles freqPlot.SelectedObjectChanged
        Dim sngFreq As Single? = Nothing 'the analysed frequency data
        Dim assOverlap As AssignmentOverlapData = Nothing 'the assignments

        If e.obj IsNot Nothing Then
            Dim vType As Type = e.obj.GetType()

            If vType Is GetType(ctrlFreqPlot.Transponder) Then
                Dim objX As ctrlFreqPlot.Transponder = DirectCast(e.obj, ctrlFreqPlot.Transponder)

                ' Membership in the first diagram identifies a victim range. With victim 3400–4200
                ' and interferer 3700–4000, the intersection is 3700–4000.
                If freqPlot.Data(0).data.Contains(objX) Then
                    'this is victim data
                    Dim lstfreq As New List(Of AssignmentOverlapData)
                    For Each freqI In objInit.currentData.iData.FreqData.Data
                        'cycle through each freq data
                        If objX.Data.IsOverlap(freqI) Then
                            'data overlaps with the interferer data - find greatest overlap frequency range (to pick the best value to use)
                            Dim freqX As Frequency = objX.Data.Intersect(freqI)

                            lstfreq.Add(New AssignmentOverlapData(objX.Data, freqI, freqX))
                        End If
                    Next

                    If lstfreq.Count > 0 Then
                        'sort results
                        lstfreq.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByAssigned())

                        'set new frequency value
                        assOverlap = lstfreq(0)

                        sngFreq = lstfreq(0).overlap(Frequency.enumType.MHz)
                    End If
                ElseIf freqPlot.Data(1).data.Contains(objX) Then
                    'this is interferer data
                    Dim lstfreq As New List(Of AssignmentOverlapData)
                    For Each freqV In objInit.currentData.vData.FreqData.Data
                        'cycle through each freq data
                        If objX.Data.IsOverlap(freqV) Then
                            'data overlaps with the victim data - find greatest overlap frequency range (to pick the best value to use)
                            Dim freqX As Frequency = objX.Data.Intersect(freqV)

                            ' The victim range always comes first in AssignmentOverlapData,
                            ' matching the victim branch above.
                            lstfreq.Add(New AssignmentOverlapData(freqV, objX.Data, freqX))
                        End If
                    Next

                    If lstfreq.Count > 0 Then
                        'sort results
                        lstfreq.Sort(New AssignmentOverlapData.FreqOverlapDataSorterByAssigned())

                        'set new frequency value
                        assOverlap = lstfreq(0)

                        sngFreq = lstfreq(0).overlap(Frequency.enumType.MHz)
                    End If
                End If
            ElseIf vType Is GetType(ctrlFreqPlot.Overlap) Then
                Dim objX As ctrlFreqPlot.Overlap = DirectCast(e.obj, ctrlFreqPlot.Overlap)

                ' An overlap marker carries only a frequency range, so its value is read directly.
                sngFreq = objX.Data(Frequency.enumType.MHz)
            End If
        End If

        If sngFreq.HasValue Then
            prevData = objInit.currentData.Clone()
            ' The undo entry is the state before the new frequency is applied.
            objInit.AddUndoOperation("Modify Analysed Frequency", prevData)

            objInit.currentData.vData.Freq = sngFreq.Value.ToString()
            objInit.currentData.vData.Freq_Value = sngFreq.Value

            If assOverlap IsNot Nothing Then
                ' assData is replaced so ShowFreqData highlights the newly chosen pair.
                objInit.currentData.assData = assOverlap
            End If

            pgInputVictim.Refresh()

            'update the freq plot viewer
            ShowFreqData(objInit.currentData, Me.freqPlot)

            ' The snapshot is refreshed after the change, so the next edit's undo entry is this
            ' new state.
            prevData = objInit.currentData.Clone()
            UpdateToolbar()

            UpdateResult()
        End If
    End Sub

#End Region

#Region "Compatibility"

    ''' <summary>
    ''' Runs Initialize again with the current state, for example after the licence has been
    ''' updated.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        Initialize(Me.objInit)
    End Sub

#End Region

#Region "tool Events"

    ''' <summary>
    ''' Reads the undo and redo availability and texts from the Undo_Redo history.
    ''' </summary>
    Private Sub UpdateToolbar()
        Me.toolUndo.Enabled = objInit.UndoEnabled()
        Me.toolUndo.Text = objInit.UndoText()
        Me.toolRedo.Enabled = objInit.RedoEnabled()
        Me.toolRedo.Text = objInit.RedoText()
    End Sub
    ''' <summary>
    ''' Shared toolbar handler. It dispatches first on the sender's type, then on the control's
    ''' Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolReset.Click, toolUndo.Click, toolRedo.Click, toolShowResult.Click, toolShowInput.Click, toolShowBeam.Click, toolShowFreq.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click, toolUsePolarisation.Click
        If TypeOf sender Is ToolStripButton Then

            Select Case CType(sender, ToolStripButton).Name
                Case Me.toolReset.Name
                    ' Stores the current state as the undo entry, then replaces currentData with a
                    ' clone of origData so the baseline stays untouched, and rebinds everything.
                    AddUndoOperation("Reset to source data", objInit.currentData.Clone())

                    objInit.currentData = objInit.origData.Clone()

                    DisplayData()
                Case Me.toolUndo.Name
                    ' The current state is handed over as a clone. The returned object replaces
                    ' currentData only if it is an InputDataHolder, and DisplayData rebinds in
                    ' either case.
                    Dim obj As Object = objInit.PerformUndo(objInit.currentData.Clone())
                    If TypeOf obj Is InputDataHolder Then
                        objInit.currentData = DirectCast(obj, InputDataHolder)
                    End If

                    DisplayData()
                Case Me.toolRedo.Name
                    Dim obj As Object = objInit.PerformRedo(objInit.currentData.Clone())
                    If TypeOf obj Is InputDataHolder Then
                        objInit.currentData = DirectCast(obj, InputDataHolder)
                    End If

                    DisplayData()
                Case Me.toolShowInput.Name
                    ' Each show toggle updates its own panel, its side of splitMain and the
                    ' overall visibility, then stores the flag for SaveData.
                    splitLeft.Panel1Collapsed = Not toolShowInput.Checked
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowInput = toolShowInput.Checked
                Case Me.toolShowResult.Name
                    splitLeft.Panel2Collapsed = Not toolShowResult.Checked
                    splitMain.Panel1Collapsed = Not toolShowInput.Checked AndAlso Not toolShowResult.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowResult = toolShowResult.Checked
                Case Me.toolShowBeam.Name
                    splitRight.Panel1Collapsed = Not toolShowBeam.Checked
                    splitMain.Panel2Collapsed = Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowBeam = toolShowBeam.Checked
                Case Me.toolShowFreq.Name
                    splitRight.Panel2Collapsed = Not toolShowFreq.Checked
                    splitMain.Panel2Collapsed = Not toolShowBeam.Checked AndAlso Not toolShowFreq.Checked
                    splitMain.Visible = toolShowInput.Checked OrElse toolShowResult.Checked OrElse toolShowBeam.Checked OrElse toolShowFreq.Checked

                    objInit.blnShowFreq = toolShowFreq.Checked
                Case Me.toolUsePolarisation.Name
                    'alter result
                    objInit.currentData.blnUsePolarisation = Me.toolUsePolarisation.Checked

                    ' Only the flag changes on the data, and the result is recomputed with or
                    ' without the polarisation factor.
                    UpdateResult()
            End Select
        ElseIf TypeOf sender Is ToolStripSplitButton Then
            Select Case CType(sender, ToolStripSplitButton).Name
                Case Me.toolReport.Name
                    ' A click on the split button's main part acts like the default report item.
                    tool_Click(Me.mnuReportDefault, Nothing)
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case CType(sender, ToolStripMenuItem).Name
                Case Me.mnuReportDefault.Name
                    ' REPORT_AP8BI names the default template. The report is filled from
                    ' ConstructLocalVariables, using the live beam viewer and a temporary
                    ' frequency plot, and opened if a path comes back.
                    Dim vInfo As IO.FileInfo = REPORT_AP8BI
                    If vInfo.Exists Then
                        'construct template 
                        Dim strFilePath As String = ConstructReport(Me.ParentForm, vInfo.FullName, ConstructLocalVariables(objInit.currentData, Me.cBeamDataViewer, Nothing), "", Nothing)

                        'open template
                        If strFilePath <> "" AndAlso TypeOf Me Is frmDock Then
                            Call OpenLink(Me, strFilePath)
                        End If
                    Else
                        If MessageBox(Me, "frmAppendix8_Bi.tool_Click.mnuReportDefault.PathNotFound", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for an Appendix8 Bidirectional Analysis was not found. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                            Dim strSubject As String = "ZendaDor Support Request"
                            Dim strMessage As String = "Error Message: frmAppendix8_Bi.tool_Click.mnuReportDefault.PathNotFound. Examined Path: " & vInfo.FullName
                            ContactSupport(strSubject, strMessage)
                        End If
                    End If
                Case Me.mnuReportCustom.Name
                    Dim strFilePath As String = ""
                    ' A chosen template goes through the same report steps. A cancelled dialog, or
                    ' a missing file, does nothing.
                    If OpenFileDialog(strFilePath, Nothing, "Appendix8 Bidirectional Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then
                        Dim vInfo As New IO.FileInfo(strFilePath)

                        If vInfo.Exists Then
                            'construct template 
                            Dim strFilePath2 As String = ConstructReport(Me.ParentForm, strFilePath, ConstructLocalVariables(objInit.currentData, Me.cBeamDataViewer, Nothing), "", Nothing)

                            'open template
                            If strFilePath2 <> "" AndAlso TypeOf Me Is frmDock Then
                                Call OpenLink(Me, strFilePath2)
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub

#End Region

#Region "context Events"

#Region "Victim"

    ''' <summary>
    ''' Resets the selected victim row to its default. It takes a snapshot, adds an undo entry
    ''' labelled 'Reset ...', and resets through the descriptor. It then redraws the plot if
    ''' FreqData was reset, refreshes the grid, and recalculates when the row affects the result.
    ''' </summary>
    Private Sub mnuVictimReset_Click(sender As Object, e As EventArgs) Handles mnuVictimReset.Click
        Dim obj As GridItem = Me.pgInputVictim.SelectedGridItem
        Dim label As String = obj.PropertyDescriptor.Name
        Dim parentLabel As String = ""
        If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
            parentLabel = obj.Parent.PropertyDescriptor.Name
        End If

        'save data in memory
        prevData = objInit.currentData.Clone()

        Dim strLabel = objInit.currentData.vData.UndoLabel(obj, "Reset")
        If strLabel <> "" Then
            objInit.AddUndoOperation(strLabel, prevData)
        End If

        ' The reset reaches the owner's Reset method, so resetting Freq also clears any stored
        ' expression.
        objInit.currentData.vData.ResetValue(obj)

        If parentLabel = "" Then
            'no parent
            Select Case label
                Case "FreqData"
                    ShowFreqData(objInit.currentData, Me.freqPlot)
            End Select
        End If

        Me.pgInputVictim.Refresh()
        UpdateToolbar()

        If objInit.currentData.vData.RequiresUpdate(obj) Then
            UpdateResult()
        End If
    End Sub
    ''' <summary>
    ''' Enables Reset only when ShouldSerializeValue returns False, and then shows the default it
    ''' would restore. With Freq at '3900' and a default of 3800, the item reads "Reset to '3800'".
    ''' An empty default shows as '(none)'.
    ''' </summary>
    Private Sub contextVictim_Opening(sender As Object, e As CancelEventArgs) Handles contextVictim.Opening
        Dim obj As GridItem = Me.pgInputVictim.SelectedGridItem

        Me.mnuVictimReset.Enabled = Not objInit.currentData.vData.ShouldSerializeValue(obj)
        If Me.mnuVictimReset.Enabled Then
            Dim strValue As String = objInit.currentData.vData.ResetValueString(obj)
            If strValue = "" Then
                strValue = "(none)"
            End If
            Me.mnuVictimReset.Text = "Reset to '" & strValue & "'"
        Else
            Me.mnuVictimReset.Text = "Reset"
        End If
    End Sub

#End Region

#Region "Interferer"

    ''' <summary>
    ''' Interferer version of the reset: same order of snapshot, undo entry, reset, optional plot
    ''' redraw, refresh and recalculation.
    ''' </summary>
    Private Sub mnuInterfererReset_Click(sender As Object, e As EventArgs) Handles mnuInterfererReset.Click
        Dim obj As GridItem = Me.pgInputInterferer.SelectedGridItem
        Dim label As String = obj.PropertyDescriptor.Name
        Dim parentLabel As String = ""
        If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
            parentLabel = obj.Parent.PropertyDescriptor.Name
        End If

        'save data in memory
        prevData = objInit.currentData.Clone()

        Dim strLabel = objInit.currentData.iData.UndoLabel(obj, "Reset")
        If strLabel <> "" Then
            objInit.AddUndoOperation(strLabel, prevData)
        End If

        objInit.currentData.iData.ResetValue(obj)

        If parentLabel = "" Then
            'no parent
            Select Case label
                Case "FreqData"
                    ShowFreqData(objInit.currentData, Me.freqPlot)
            End Select
        End If

        Me.pgInputInterferer.Refresh()
        UpdateToolbar()

        If objInit.currentData.iData.RequiresUpdate(obj) Then
            UpdateResult()
        End If
    End Sub
    ''' <summary>
    ''' Same rule as the victim menu: the item is enabled only when the row differs from its
    ''' default, as the interferer's ShouldSerializeValue reports it.
    ''' </summary>
    Private Sub contextInterferer_Opening(sender As Object, e As CancelEventArgs) Handles contextInterferer.Opening
        Dim obj As GridItem = Me.pgInputInterferer.SelectedGridItem

        Me.mnuInterfererReset.Enabled = Not objInit.currentData.iData.ShouldSerializeValue(obj)
        If Me.mnuInterfererReset.Enabled Then
            Dim strValue As String = objInit.currentData.iData.ResetValueString(obj)
            If strValue = "" Then
                strValue = "(none)"
            End If
            Me.mnuInterfererReset.Text = "Reset to '" & strValue & "'"
        Else
            Me.mnuInterfererReset.Text = "Reset"
        End If
    End Sub

#End Region

#End Region

End Class
