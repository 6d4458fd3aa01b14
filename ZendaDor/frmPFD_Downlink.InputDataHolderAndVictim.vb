' Holds the victim and interferer inputs for the downlink PFD calculation, together with the
' service area, earth station, test point and contour wrappers the form draws and edits. The
' InputDataHolder constructor splits an Appendix 5 result into a victim part (gInputDataVictim),
' an interferer part (gInputDataInterferer) and BeamDataObjects wrappers built at each side's
' orbital position. The To*Data methods then rebuild linked notice, beam, group and emission
' objects from the edited wrappers. gInputDataVictim is the object shown in the property grid:
' ValidateUpdate, UpdateSelected, RequiresUpdate and UndoLabel route each grid change by its
' parent property name (Notice, Beam, Group or top level) to the wrapped object or to local
' handlers.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports ZendaDor.CosmicScience.Math
Imports WeifenLuo.WinFormsUI.Docking
Imports ZendaDor.Grid
Imports ZendaDor.Coordination
Imports ZendaDor.PFD_Downlink_Limits


Partial Public Class frmPFD_Downlink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class InputDataHolder
        Implements ICloneable
        Implements IDisposable




        ''' <summary>
        ''' Reads everything from one Res554Data: the victim side comes from obj.vGroup and its
        ''' parents, and the interferer side from obj.iEmiss and its parents. Each side uses its own
        ''' orbital position, so the victim and interferer wrappers can sit at different longitudes.
        ''' </summary>
        Public Sub New(ByVal obj As Appendix5.Res554Data)
            ' OrbitalPosition.Value is read without a HasValue check, so the victim notice must
            ' already have an orbital position set.
            Dim orbitPosition As Single = obj.vGroup.Parent.Parent.OrbitalPosition.Value
            vData = New gInputDataVictim(obj)

            ' The service area is looked up by the group's SA number. If the group has no number,
            ' or the lookup returns Nothing, a placeholder wrapper named "SA" with number "1" is
            ' built around a Nothing area.
            Dim vSA As ZendaDor.ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.vGroup.SANumber.HasValue Then
                vSA = obj.vGroup.Parent.Diagrams.FindSA(obj.vGroup.SANumber.Value, True)
                If vSA Is Nothing Then
                    Me.vSA = New BeamDataObjects.bServiceAreaData(vSA, orbitPosition, "SA", "1", True)
                Else
                    Me.vSA = New BeamDataObjects.bServiceAreaData(vSA, orbitPosition, vSA.SAName, vSA.SANumber, True)
                End If
            Else
                Me.vSA = New BeamDataObjects.bServiceAreaData(vSA, orbitPosition, "SA", "1", True)
            End If
            ' vES is only created when the result carries a victim earth station location.
            ' Otherwise it stays Nothing, which is why Clone and Dispose check it first.
            If obj.vESLocation.HasValue Then
                vES = New BeamDataObjects.bEarthStationData("Victim ES Location", obj.vESLocation.Value, BeamDataObjects.bEarthStationData.typES.Specific, orbitPosition)
                vES.image = My.Resources.es_antenna
                vES.selectedImage = My.Resources.es_antenna_large
            End If
            ' The test point list is built from the victim group itself, not from a service area.
            vTP = New BeamDataObjects.bEarthStationList("Victim Test Points", obj.vGroup, orbitPosition)

            ' The interferer's notice is three Parent steps above the emission (emission, group,
            ' beam, notice), one step more than on the victim side, which starts from a group.
            Dim iOrbitPosition As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value
            iData = New gInputDataInterferer(obj)

            ' The interferer coverage contour is taken from the interferer beam's diagrams and
            ' wrapped at the interferer's orbital position.
            Dim iCO As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.iEmiss.Parent.Parent.Diagrams.antennaCO
            Me.iCO = New BeamDataObjects.bContourData(iCO, iOrbitPosition, True)

            ' Uses the same SA lookup and "SA"/"1" placeholder rule as the victim side, but with
            ' the SA number of the emission's parent group.
            Dim iSA As ZendaDor.ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.iEmiss.Parent.SANumber.HasValue Then
                iSA = obj.iEmiss.Parent.Parent.Diagrams.FindSA(obj.iEmiss.Parent.SANumber.Value, True)
                If iSA Is Nothing Then
                    Me.iSA = New BeamDataObjects.bServiceAreaData(iSA, iOrbitPosition, "SA", "1", True)
                Else
                    Me.iSA = New BeamDataObjects.bServiceAreaData(iSA, iOrbitPosition, iSA.SAName, iSA.SANumber, True)
                End If
            Else
                Me.iSA = New BeamDataObjects.bServiceAreaData(iSA, iOrbitPosition, "SA", "1", True)
            End If

            ' iPointing is not set here, so it stays Nothing until some other code assigns it.
            limit = obj.Limit
        End Sub
        ''' <summary>
        ''' Rebuilds a linked victim notice → beam → group chain from the edited grid data and
        ''' returns it through the ByRef arguments. Unlike ToVData, it also copies the edited
        ''' frequency range and gives the beam a fresh diagram set that holds only the victim
        ''' service area.
        ''' </summary>
        Public Sub ToVDataForLimit(ByRef vNotice As Coordination.Data.cNoticeData, ByRef vBeam As Coordination.Data.cBeamData, ByRef vGroup As Coordination.Data.cGroupData)
            vNotice = vData.Notice.ToNoticeData()
            vBeam = vData.Beam.ToBeamData()
            vGroup = vData.Group.ToGroupData()
            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
            vGroup.Freq = vData.FreqData

            ' A new Diagrams_SpaceStation replaces whatever diagrams the rebuilt beam had, so the
            ' limit calculation sees only the service area edited in this form.
            vBeam.Diagrams = New Diagrams_SpaceStation()
            vBeam.Diagrams.saCO.Add(vSA.SA)

        End Sub
        ''' <summary>
        ''' Same chain as ToVDataForLimit, but without the FreqData copy and without replacing the
        ''' beam diagrams.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As Coordination.Data.cNoticeData, ByRef vBeam As Coordination.Data.cBeamData, ByRef vGroup As Coordination.Data.cGroupData)
            vNotice = vData.Notice.ToNoticeData()
            vBeam = vData.Beam.ToBeamData()
            vGroup = vData.Group.ToGroupData()
            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
        End Sub

        ''' <summary>
        ''' Rebuilds the interferer notice → beam → group → emission chain. It does not attach
        ''' frequencies or diagrams; ToIDataForLimit does.
        ''' </summary>
        Public Sub ToIData(ByRef iNotice As Coordination.Data.cNoticeData, ByRef iBeam As Coordination.Data.cBeamData, ByRef iGroup As Coordination.Data.cGroupData, ByRef iEmiss As Coordination.Data.cEmissionData)
            iNotice = iData.Notice.ToNoticeData
            iBeam = iData.Beam.ToBeamData
            iGroup = iData.Group.ToGroupData
            iEmiss = iData.Emiss.ToEmissionData
            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
        End Sub
        ''' <summary>
        ''' Builds the same chain as ToIData, then adds the edited frequency range, the interferer's
        ''' coverage antenna and its service area so the limit check can run on the edited values.
        ''' </summary>
        Public Sub ToIDataForLimit(ByRef iNotice As Coordination.Data.cNoticeData, ByRef iBeam As Coordination.Data.cBeamData, ByRef iGroup As Coordination.Data.cGroupData, ByRef iEmiss As Coordination.Data.cEmissionData)
            iNotice = iData.Notice.ToNoticeData
            iBeam = iData.Beam.ToBeamData
            iGroup = iData.Group.ToGroupData
            iEmiss = iData.Emiss.ToEmissionData
            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
            ' The frequency range is set after AddEmission, so it is the last value written to the
            ' group in this chain.
            iGroup.Freq = iData.FreqData
            iBeam.Diagrams = New Diagrams_SpaceStation()
            iBeam.Diagrams.antennaCO = iCO.Antenna()
            iBeam.Diagrams.saCO.Add(iSA.SA())
        End Sub

        ''' <summary>
        ''' Builds a new holder field by field. Each member is cloned only when it is not Nothing,
        ''' so unset members such as vES or iPointing stay Nothing in the copy instead of raising an
        ''' error.
        ''' </summary>
        Public Function Clone() As InputDataHolder
            Dim r As New InputDataHolder
            With r
                If vData IsNot Nothing Then .vData = vData.Clone

                If Me.vSA IsNot Nothing Then .vSA = Me.vSA.Clone
                If Me.vTP IsNot Nothing Then .vTP = Me.vTP.Clone
                If Me.vES IsNot Nothing Then .vES = Me.vES.Clone

                If iData IsNot Nothing Then .iData = iData.Clone

                If Me.iCO IsNot Nothing Then .iCO = Me.iCO.Clone
                If Me.iSA IsNot Nothing Then .iSA = Me.iSA.Clone
                If Me.iPointing IsNot Nothing Then .iPointing = Me.iPointing.Clone
                If limit IsNot Nothing Then .limit = limit.Clone
            End With
            Return r
        End Function

        ''' <summary>
        ''' Exposes the strongly typed Clone through ICloneable. Callers using the interface get an
        ''' Object that must be cast back to InputDataHolder.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

#Region "IDisposable Support"

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only the BeamDataObjects wrappers are disposed. vData, iData and limit are left
            ' untouched.
            If Not Me.disposedValue Then
                If disposing Then
                    If Me.vSA IsNot Nothing Then Me.vSA.Dispose()
                    If Me.vTP IsNot Nothing Then Me.vTP.Dispose()
                    If Me.vES IsNot Nothing Then Me.vES.Dispose()

                    If Me.iCO IsNot Nothing Then Me.iCO.Dispose()
                    If Me.iSA IsNot Nothing Then Me.iSA.Dispose()
                    If Me.iPointing IsNot Nothing Then Me.iPointing.Dispose()

                End If

            End If
            ' The flag is set after the check, so a second Dispose call skips all the cleanup.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' Standard pattern: stops the runtime from calling a finalizer after an explicit
            ' Dispose.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    <Serializable()> Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' NonSerialized on the event keeps its handler list out of serialization, so subscribers
        ''' are not written with the victim data.
        ''' </summary>
        <NonSerialized()> Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' The Category, TypeConverter, DisplayName and Description attributes control how the
        ''' property grid groups, expands and labels these values. The expandable converter lets the
        ''' grid open Notice, Beam and Group as child rows, and ValidateUpdate depends on those
        ''' child rows.
        ''' </summary>
        <System.ComponentModel.Category("Victim Data"), _
           System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter)), _
           System.ComponentModel.DisplayName("Network Parameters"), _
           System.ComponentModel.Description("Victim Network Parameters.")> _
        Public Property Notice() As Coordination.Data.gNoticeData

        <System.ComponentModel.Category("Victim Data"), _
           System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter)), _
           System.ComponentModel.DisplayName("Beam Parameters"), _
           System.ComponentModel.Description("Victim Beam Parameters.")> _
        Public Property Beam() As Coordination.Data.gBeamData

        <System.ComponentModel.Category("Victim Data"), _
           System.ComponentModel.TypeConverter(GetType(modExpandableObjectConverter)), _
           System.ComponentModel.DisplayName("Group Parameters"), _
           System.ComponentModel.Description("Group Parameters.")> _
        Public Property Group() As Coordination.Data.gGroupData

        ''' <summary>
        ''' Frequency values are shown through a custom converter and edited through a drop-down
        ''' editor, not typed in as plain text.
        ''' </summary>
        <System.ComponentModel.Category("Victim Data"), _
       System.ComponentModel.TypeConverter(GetType(Coordination.Data.FrequencyConverter)), _
       System.ComponentModel.Editor(GetType(Coordination.Data.FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), _
       System.ComponentModel.DisplayName("Frequency Range"), _
       System.ComponentModel.Description("Frequency data.")> _
        Public Property FreqData() As Frequencies
        Private Function ShouldSerializeFreqData() As Boolean
            Return Me.FreqData.Equals(FreqData_Default)
        End Function
        Private Sub ResetFreqData()
            Me.FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub
        ''' <summary>
        ''' Accepts any Frequencies instance. Any other type shows an exclamation message and
        ''' returns False, and ValidateUpdate then writes the old value back.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies Then
                'update 
                Return True
            Else
                Main.MessageBox(Nothing, "frmPFD_Downlink.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
        ''' <summary>
        ''' FreqData_Default is set in every constructor to a separate Clone of the starting
        ''' frequency range. ResetFreqData rebuilds FreqData from it.
        ''' </summary>
        Private FreqData_Default As Frequencies

        <System.ComponentModel.Category("Victim Data"), _
           System.ComponentModel.TypeConverter(GetType(NoteConverter)), _
           System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)), _
           System.ComponentModel.DisplayName("Note"), _
           System.ComponentModel.Description("Note - provides a place to create notes associated with this data.")> _
        Public Property Note() As String
        Private Function ShouldSerializeNote() As Boolean
            Return Me.Note = Note_Default
        End Function
        Private Sub ResetNote()
            Me.Note = Note_Default
        End Sub
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            'update 
            Return True
        End Function
        Private Note_Default As String

        ''' <summary>
        ''' The parameterless constructor wraps empty notice, beam and group objects and sets a
        ''' single 3400–4200 MHz band. Clone uses it and then overwrites every field.
        ''' </summary>
        Public Sub New()
            Notice = New Coordination.Data.gNoticeData(New Coordination.Data.cNoticeData)
            Beam = New Coordination.Data.gBeamData(New Coordination.Data.cBeamData)
            Group = New Coordination.Data.gGroupData(New Coordination.Data.cGroupData)
            ' The Frequency constructor here takes the band edges as strings with a unit, so
            ' "3400" and "4200" mean 3400 MHz and 4200 MHz.
            FreqData = New Frequencies(New System.Collections.Generic.List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            FreqData_Default = FreqData.Clone
        End Sub
        ''' <summary>
        ''' Handles a downlink result that may have no victim group. In that case a stand-alone
        ''' "Earth" victim is made at the interferer's orbital position, with the interferer group's
        ''' frequencies. Otherwise the victim notice, beam and group are cloned from the result.
        ''' </summary>
        Public Sub New(ByVal obj As PFD_DownlinkGSO.ResultDownlink)
            ' With no victim group, the victim group object is left empty. Only the notice name,
            ' orbital position and beam name are filled.
            If obj.vGroup Is Nothing Then
                Dim vNotice As New Coordination.Data.cNoticeData
                vNotice.SatelliteNetworkName = "Earth"
                vNotice.OrbitalPosition = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition

                Dim vBeam As New Coordination.Data.cBeamData
                vBeam.Name = "Earth"

                Dim vGroup As New Coordination.Data.cGroupData
                Notice = New Coordination.Data.gNoticeData(vNotice)
                Beam = New Coordination.Data.gBeamData(vBeam)
                Group = New Coordination.Data.gGroupData(vGroup)

                ' Two separate Clone calls give FreqData and its default different objects, so
                ' editing FreqData in the grid does not change the default used by ResetFreqData.
                FreqData = obj.iEmiss.Parent.Freq.Clone()
                FreqData_Default = obj.iEmiss.Parent.Freq.Clone()
            Else
                ' The wrappers are built over Clone results, not the result's own objects, so grid
                ' edits act on those clones.
                Dim vNotice As Coordination.Data.cNoticeData = obj.vGroup.Parent.Parent.Clone()
                Dim vBeam As Coordination.Data.cBeamData = obj.vGroup.Parent.Clone()
                ' Beam diagrams are cleared on the copy. For this form, service areas and contours
                ' are held in InputDataHolder's wrappers, and ToVDataForLimit attaches a new
                ' diagram set.
                vBeam.Diagrams = Nothing
                Dim vGroup As Coordination.Data.cGroupData = obj.vGroup.Clone()

                Notice = New Coordination.Data.gNoticeData(vNotice)
                Beam = New Coordination.Data.gBeamData(vBeam)
                Group = New Coordination.Data.gGroupData(vGroup)

                FreqData = vGroup.Freq.Clone()
                FreqData_Default = vGroup.Freq.Clone()
            End If

        End Sub
        ''' <summary>
        ''' Same clone, clear-diagrams, wrap pattern as the victim branch above, for Appendix 30
        ''' Annex 4 results. This overload expects a victim group to be present.
        ''' </summary>
        Public Sub New(ByVal obj As Appendix30_Annex4.ResultData)
            Dim vNotice As Coordination.Data.cNoticeData = obj.vGroup.Parent.Parent.Clone()
            Dim vBeam As Coordination.Data.cBeamData = obj.vGroup.Parent.Clone()
            vBeam.Diagrams = Nothing
            Dim vGroup As Coordination.Data.cGroupData = obj.vGroup.Clone()

            Notice = New Coordination.Data.gNoticeData(vNotice)
            Beam = New Coordination.Data.gBeamData(vBeam)
            Group = New Coordination.Data.gGroupData(vGroup)

            FreqData = vGroup.Freq.Clone()
            FreqData_Default = vGroup.Freq.Clone()
        End Sub
        Public Sub New(ByVal obj As Appendix30_Annex1.ResultData)
            Dim vNotice As Coordination.Data.cNoticeData = obj.vGroup.Parent.Parent.Clone()
            Dim vBeam As Coordination.Data.cBeamData = obj.vGroup.Parent.Clone()
            vBeam.Diagrams = Nothing
            Dim vGroup As Coordination.Data.cGroupData = obj.vGroup.Clone()

            Notice = New Coordination.Data.gNoticeData(vNotice)
            Beam = New Coordination.Data.gBeamData(vBeam)
            Group = New Coordination.Data.gGroupData(vGroup)

            FreqData = vGroup.Freq.Clone()
            FreqData_Default = vGroup.Freq.Clone()
        End Sub
        Public Sub New(ByVal obj As Appendix5.Res554Data)
            Dim vNotice As Coordination.Data.cNoticeData = obj.vGroup.Parent.Parent.Clone()
            Dim vBeam As Coordination.Data.cBeamData = obj.vGroup.Parent.Clone()
            vBeam.Diagrams = Nothing
            Dim vGroup As Coordination.Data.cGroupData = obj.vGroup.Clone()

            Notice = New Coordination.Data.gNoticeData(vNotice)
            Beam = New Coordination.Data.gBeamData(vBeam)
            Group = New Coordination.Data.gGroupData(vGroup)

            FreqData = vGroup.Freq.Clone()
            FreqData_Default = vGroup.Freq.Clone()
        End Sub

        ''' <summary>
        ''' Switches off grid rows for notice type, beam direction, gain, diagrams and steerability,
        ''' and group noise, polarisation and SA number. These switches are set on the wrapped
        ''' objects, so they apply to every grid showing the same wrappers.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False

            Beam.showDirection = False
            Beam.showGain = False
            Beam.showDiagrams = False
            Beam.showIsSteerable = False

            Group.showNoise = False
            Group.showPolarisation = False
            Group.showPolarisationAngle = False
            Group.showSANumber = False
        End Sub

        ''' <summary>
        ''' Merges the report variables of notice, beam and group, each asked for with prefix "V".
        ''' When keys clash, the first one added wins, so Notice beats Beam, and Beam beats Group.
        ''' </summary>
        Public Function ReportVariables() As Generic.Dictionary(Of String, String)
            Dim r As New Generic.Dictionary(Of String, String)
            For Each kvp As Generic.KeyValuePair(Of String, String) In Notice.ReportVariables("V")
                ' The ContainsKey check stops Dictionary.Add from throwing on a duplicate key.
                If Not r.ContainsKey(kvp.Key) Then r.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp As Generic.KeyValuePair(Of String, String) In Beam.ReportVariables("V")
                If Not r.ContainsKey(kvp.Key) Then r.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp As Generic.KeyValuePair(Of String, String) In Group.ReportVariables("V")
                If Not r.ContainsKey(kvp.Key) Then r.Add(kvp.Key, kvp.Value)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Notice, Beam and Group are cloned without Nothing checks, so all three must be set;
        ''' every constructor here sets them. Frequency fields become Nothing when either the object
        ''' or its Data list is Nothing.
        ''' </summary>
        Public Function Clone() As gInputDataVictim
            Dim r As New gInputDataVictim
            With r
                .Notice = Me.Notice.Clone
                .Beam = Me.Beam.Clone
                .Group = Me.Group.Clone

                ' Builds a new Frequencies over the existing Data list, passing False and 0, the
                ' same arguments ResetFreqData uses.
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

                ' Strings are immutable, so assigning Note and Note_Default is enough for the
                ' copy.
                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With
            Return r
        End Function


        ''' <summary>
        ''' Called after the grid has already written a value. It returns True to keep the change.
        ''' Rows under Notice, Beam or Group are passed to that object's own ValidateUpdate.
        ''' Top-level FreqData and Note are checked here, and any other row shows an error with an
        ''' option to contact support.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean
            Dim PropertyName As String = obj.ChangedItem.PropertyDescriptor.Name()
            Dim ParentPropertyName As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then ParentPropertyName = obj.ChangedItem.Parent.PropertyDescriptor.Name()
            Dim UpdatedValue As Object = obj.ChangedItem.Value
            Dim UpdateState As Boolean = False
            ' For a top-level row, the grid item's parent has no PropertyDescriptor, so
            ' ParentPropertyName stays "" and the "" case handles it. For example, editing Note
            ' gives ParentPropertyName "" and PropertyName "Note".
            Select Case ParentPropertyName
                Case "Notice"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gNoticeData Then
                        UpdateState = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gBeamData Then
                        UpdateState = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gGroupData Then
                        UpdateState = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gGroupData).ValidateUpdate(obj)
                    End If
                ' Only top-level rows are rolled back in this method. Rejections under Notice,
                ' Beam and Group are left to the nested ValidateUpdate calls.
                Case ""
                    Select Case PropertyName
                        Case "FreqData"
                            UpdateState = ValidateUpdateFreqData(UpdatedValue)
                        Case "Note"
                            UpdateState = ValidateUpdateNote(UpdatedValue)
                        Case Else
                            ' Button2 is labelled "Contact Support". Choosing it opens a support
                            ' request that names the property the user tried to change.
                            If Main.MessageBox(Nothing, "frmPFD_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                Dim Subject As String = "ZendaDor Support Request"
                                Dim Message As String = "Error Message: frmPFD_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Main.ContactSupport(Subject, Message)
                            End If
                            UpdateState = False
                    End Select
                    ' Writes OldValue back through the property descriptor, so a rejected edit
                    ' leaves the grid showing the previous value.
                    If UpdateState = False Then
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                Case Else
                    If Main.MessageBox(Nothing, "frmPFD_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim Subject As String = "ZendaDor Support Request"
                        Dim Message As String = "Error Message: frmPFD_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Main.ContactSupport(Subject, Message)
                    End If
                    UpdateState = False
            End Select

            Return UpdateState

        End Function

        ''' <summary>
        ''' Passes the selected grid item only to the wrapper that owns it, and passes Nothing to
        ''' the other so it can clear its own selection state. Selecting no item sends Nothing to
        ''' both.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As GridItem)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gBeamData Then
                Beam.UpdateSelected(obj)
            Else
                Beam.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gGroupData Then
                Group.UpdateSelected(obj)
            Else
                Group.UpdateSelected(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Only a change to the notice's OrbitalPosition asks for an update. The empty Beam, Group
        ''' and top-level cases fall through to False.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As GridItem) As Boolean
            With obj
                Dim PropertyName As String = .PropertyDescriptor.Name
                Dim ParentPropertyName As String = ""
                If .Parent IsNot Nothing AndAlso .Parent.PropertyDescriptor IsNot Nothing Then ParentPropertyName = .Parent.PropertyDescriptor.Name
                Select Case ParentPropertyName
                    Case "Notice"
                        Select Case PropertyName
                            Case "OrbitalPosition"
                                Return True
                        End Select
                    Case "Beam"
                    Case "Group"
                    Case ""
                        Select Case PropertyName
                            Case "FreqData"
                            Case "Note"
                        End Select
                End Select
                Return False
            End With
        End Function

        ''' <summary>
        ''' Builds an undo caption from the prefix, the word "Victim" and a readable property name.
        ''' For example, prefix "Undo" on the FreqData row gives "Undo Victim Frequency Data". Rows
        ''' it cannot name return "".
        ''' </summary>
        Public Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String
            With obj
                Dim PropertyName As String = .PropertyDescriptor.Name
                Dim ParentPropertyName As String = ""
                If .Parent IsNot Nothing AndAlso .Parent.PropertyDescriptor IsNot Nothing Then ParentPropertyName = .Parent.PropertyDescriptor.Name
                Select Case ParentPropertyName
                    Case "Notice"
                        ' OrbitalPosition leaves the Select and returns "", so that change gets no
                        ' victim undo label from here.
                        If PropertyName = "OrbitalPosition" Then Exit Select
                        If Not TypeOf obj.Parent.Value Is Coordination.Data.gNoticeData Then Exit Select
                        Return preFix & " " & "Victim" & " " & CType(obj.Parent.Value, Coordination.Data.gNoticeData).PropertyName(PropertyName)
                    Case "Beam"
                        If Not TypeOf obj.Parent.Value Is Coordination.Data.gBeamData Then Exit Select
                        Return preFix & " " & "Victim" & " " & CType(obj.Parent.Value, Coordination.Data.gBeamData).PropertyName(PropertyName)
                    Case "Group"
                        If Not TypeOf obj.Parent.Value Is Coordination.Data.gGroupData Then Exit Select
                        Return preFix & " " & "Victim" & " " & CType(obj.Parent.Value, Coordination.Data.gGroupData).PropertyName(PropertyName)
                    Case ""
                        Select Case PropertyName
                            Case "FreqData"
                                Return preFix & " " & "Victim" & " " & "Frequency Data"
                            Case "Note"
                                Return preFix & " " & "Victim" & " " & "Note"
                        End Select
                End Select
                Return ""
            End With
        End Function
    End Class

End Class
