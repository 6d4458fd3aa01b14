' Holds the beam and group records of a coordination data set and connects them to a property
' grid, tree views and binary serialization. When a grid edit arrives, ValidateUpdate has already
' received the new value in the object. It dispatches on the property name, writes the old value
' back on failure, and on success refreshes which properties are browsable. Numeric fields keep
' three things: the display text, a parsed value (*_Value), a *_Default and sometimes a *_Maths
' expression, and every reset, copy or save works on all of them together. Beams get their notice
' through the RequestNoticeData event, which decides whether Diagrams is visible and which notice
' the diagram editor starts from.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports ZendaDor.ITUCommon
Imports ITUAPI.GIMS

Namespace Coordination
Partial Public Class Data
    Partial Public Class gBeamData
        Implements gUpdateView, ISerializable, ICloneable

        ''' <summary>
        ''' Carries a notice back from whichever handler answers RequestNoticeData; the raiser
        ''' creates it empty and reads objNotice afterwards, which stays Nothing when no handler
        ''' sets it.
        ''' </summary>
        <Serializable>
        Public Class RequestNoticeEventArgs
            Inherits EventArgs
            Public Property objNotice As cNoticeData = Nothing
            Public Sub New()
            End Sub
            Public Sub New(_objNotice As cNoticeData)
                objNotice = _objNotice
            End Sub
        End Class
        ''' <summary>
        ''' Raises RequestNoticeData synchronously, so any handler has filled e.objNotice by the
        ''' time this returns; UpdateView and the diagram editor both depend on that.
        ''' </summary>
        Protected Overridable Sub OnRequestNoticeData(e As RequestNoticeEventArgs)
            RaiseEvent RequestNoticeData(Me, e)
        End Sub

        ''' <summary>
        ''' Runs after the grid has already stored the new value: routes on the property name to the
        ''' matching validator, refreshes browsability on success, and on failure writes OldValue
        ''' back so the object never keeps a rejected value. Returns the validator's verdict.
        ''' </summary>
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            Dim objValue As Object = obj.ChangedItem.Value
            Dim blnValid As Boolean = False

            Select Case obj.ChangedItem.PropertyDescriptor.Name
                Case "Direction"
                    blnValid = ValidateUpdateDirection(objValue)
                Case "BeamName"
                    blnValid = ValidateUpdateBeamName(objValue)
                Case "Gain"
                    blnValid = ValidateUpdateGain(objValue)
                Case "IsSteerable"
                    blnValid = ValidateUpdateIsSteerable(objValue)
                Case "Diagrams"
                    blnValid = ValidateUpdateDiagrams(objValue)
                Case Else
                    ' Unknown property names are always rejected; choosing Button2 ("Contact
                    ' Support") opens a support request naming the property, and in either case
                    ' the value is reverted below.
                    If MessageBox(Nothing, "Coordination.Data.gBeamData.ValidateUpdate.UnknownValue",
                                  "Unknown Value", frmMessage.enumMessage.typError,
                                  "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.",
                                  frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strBody As String = "Error Message: Coordination.Data.gBeamData.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        ContactSupport(strSubject, strBody)
                    End If
                    blnValid = False
            End Select

            If blnValid Then
                UpdateView()
            Else
                ' Reverting through the descriptor runs the property setter exactly as a grid edit
                ' would.
                obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
            End If

            Return blnValid
        End Function

        ''' <summary>
        ''' Chooses the text the Gain cell shows. When Gain is the selected item and an expression
        ''' is stored, the expression is shown for editing; otherwise Gain shows Gain_Value as text.
        ''' Example: Gain_Maths "30+2" with Gain selected shows "30+2"; selecting another item, or
        ''' passing Nothing, shows Gain_Value's text, which is "" when Gain_Value is Nothing.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            If obj IsNot Nothing Then
                If obj.PropertyDescriptor.Name = "Gain" Then
                    If Gain_Maths <> "" Then
                        Gain = Gain_Maths
                        Exit Sub
                    End If
                End If
            End If
            Gain = Gain_Value.ToString
        End Sub

        Public Sub HideFieldsByType(Optional ByVal typData As gDataType = gDataType.All)
            Select Case typData
                Case gDataType.GIMS, gDataType.GIMSBR
                    showIsSteerable = False
                Case Else
                    showIsSteerable = False
            End Select

            ' Goes through gUpdateView, which maps to the private UpdateView below, so the
            ' browsable flags take effect at once.
            CType(Me, gUpdateView).UpdateView()
        End Sub
        ''' <summary>
        ''' Gives the text a reset would show for the selected property, taken from the *_Default
        ''' fields. Direction uses its type's converter so the text matches the grid, and Diagrams
        ''' uses the local converter, giving "Diagram Data" or "(none)". Unknown names, or a Nothing
        ''' item or descriptor, return "".
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Select Case obj.PropertyDescriptor.Name
                    Case "Direction"
                        Return TypeDescriptor.GetConverter(Direction_Default).ConvertToString(Direction_Default)
                    Case "BeamName"
                        Return BeamName_Default.ToString
                    Case "Gain"
                        Return Gain_Default.ToString
                    Case "IsSteerable"
                        Return IsSteerable_Default.ToString
                    Case "Diagrams"
                        Return New DiagramData_SpaceStationConverter().ConvertToString(Diagrams_Default)
                End Select
            End If

            Return ""
        End Function

        ''' <summary>
        ''' BeamName is the label for tree nodes and for anywhere the beam is shown as text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.BeamName
        End Function
        ''' <summary>
        ''' Maps a property's code name to the label used in messages; any name not listed falls
        ''' back to "Beam".
        ''' </summary>
        Public Function PropertyName(strProperty As String) As String
            Select Case strProperty
                Case "Direction"
                    Return "Direction"
                Case "BeamName"
                    Return "Beam Name"
                Case "Gain"
                    Return "Beam Gain"
                Case "IsSteerable"
                    Return "Steerable Flag"
                Case "Diagrams"
                    Return "Diagrams"
                Case Else
                    Return "Beam"
            End Select
        End Function
        ''' <summary>
        ''' Builds report entries keyed by upper-case names with preFix prepended, only for
        ''' properties currently shown. For example, preFix "TX_" with Direction and BeamName shown
        ''' gives "TX_DIRECTION" and "TX_BEAMNAME". Hidden properties are left out rather than added
        ''' empty, and Diagrams is not reported. The keys within one call are distinct, so Add
        ''' cannot collide.
        ''' </summary>
        Public Function ReportVariables(Optional preFix As String = "") As Dictionary(Of String, String)
            Dim dicResults As Dictionary(Of String, String) = New Dictionary(Of String, String)

            If showDirection Then
                dicResults.Add(preFix & "DIRECTION", TypeDescriptor.GetConverter(Me.Direction).ConvertToString(Me.Direction))
            End If

            If showBeamName Then
                dicResults.Add(preFix & "BEAMNAME", Me.BeamName)
            End If
            If showIsSteerable Then
                dicResults.Add(preFix & "BEAMISSTEERABLE", Me.IsSteerable.ToString)
            End If
            If showGain Then
                dicResults.Add(preFix & "BEAMGAIN", Me.Gain)
            End If

            Return dicResults
        End Function

        ''' <summary>
        ''' Copies the current value, default and show flag of each property into a new beam.
        ''' Diagrams and its default are copied through their own Clone instead of sharing the
        ''' reference, and Nothing is kept as Nothing.
        ''' </summary>
        Public Function Clone() As gBeamData
            Dim _Clone As gBeamData = New gBeamData()

            With _Clone
                .Direction = Me.Direction
                .Direction_Default = Me.Direction_Default
                .showDirection = Me.showDirection

                .BeamName = Me.BeamName
                .BeamName_Default = Me.BeamName_Default
                .showBeamName = Me.showBeamName

                ' Gain is copied as display text along with Gain_Value and Gain_Maths, so the copy
                ' shows the same text whether or not an expression was in use.
                .Gain = Me.Gain
                .Gain_Default = Me.Gain_Default
                .Gain_Value = Me.Gain_Value
                .Gain_Maths = Me.Gain_Maths
                .showGain = Me.showGain

                .IsSteerable = Me.IsSteerable
                .IsSteerable_Default = Me.IsSteerable_Default
                .showIsSteerable = Me.showIsSteerable

                If Me.Diagrams Is Nothing Then
                    .Diagrams = Nothing
                Else
                    .Diagrams = Me.Diagrams.Clone
                End If
                If Me.Diagrams_Default Is Nothing Then
                    .Diagrams_Default = Nothing
                Else
                    .Diagrams_Default = Me.Diagrams_Default.Clone
                End If
                .showDiagrams = Me.showDiagrams
            End With

            Return _Clone
        End Function
        ''' <summary>
        ''' ICloneable entry point; returns the typed clone as Object.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone()
        End Function

        ''' <summary>
        ''' Modal editor for Diagrams. It asks listeners for the notice first so frmBeamData can be
        ''' initialised with the beam and its notice. It returns the form's data on OK. On cancel,
        ''' when the context instance is not a beam, or when no editor service is available, it
        ''' returns the incoming value unchanged.
        ''' </summary>
        Private Class DiagramData_SpaceStationEditor
            Inherits UITypeEditor
            Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
                Return UITypeEditorEditStyle.Modal
            End Function
            Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
                Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
                Dim objBeamData As gBeamData = Nothing
                If TypeOf context.Instance Is gBeamData Then objBeamData = CType(context.Instance, gBeamData)
                If objBeamData IsNot Nothing AndAlso editorService IsNot Nothing Then
                    Using frm As New frmBeamData
                        Dim objArgs As gBeamData.RequestNoticeEventArgs = New gBeamData.RequestNoticeEventArgs()
                        objBeamData.OnRequestNoticeData(objArgs)
                        frm.Initialize(objBeamData, objArgs.objNotice)
                        If editorService.ShowDialog(frm) = DialogResult.OK Then
                            value = frm.RetrieveData
                        End If
                    End Using
                End If

                Return value
            End Function
        End Class
        ''' <summary>
        ''' Display converter for Diagrams: any Diagrams_SpaceStation becomes "Diagram Data", and
        ''' every other value, including Nothing, becomes "(none)"; only ConvertTo is overridden.
        ''' </summary>
        Private Class DiagramData_SpaceStationConverter
            Inherits TypeConverter
            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is Diagrams_SpaceStation Then
                    Return "Diagram Data"
                End If

                Return "(none)"
            End Function
        End Class

        ''' <summary>
        ''' Builds a node labelled with BeamName and tagged with the beam, so a tree selection leads
        ''' back to it. The icon depends on direction; other directions keep the tree's default
        ''' image.
        ''' </summary>
        Public Function ToNode() As TreeNode
            Dim tmpNode As TreeNode = New TreeNode(Me.ToString)

            tmpNode.Tag = Me

            Select Case Me.Direction
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    tmpNode.ImageKey = "BEAMUP"
                    tmpNode.SelectedImageKey = "BEAMUP"
                Case FilingData.BeamData.typEmissionDirection.Downlink
                    tmpNode.ImageKey = "BEAMDOWN"
                    tmpNode.SelectedImageKey = "BEAMDOWN"
            End Select

            Return tmpNode
        End Function

        ''' <summary>
        ''' Applies the same label, tag and icons as ToNode to an existing node; for a direction
        ''' other than uplink or downlink the node keeps whatever image keys it already had.
        ''' </summary>
        Public Sub UpdateNode(node As TreeNode)
            node.Text = Me.ToString
            node.Tag = Me

            Select Case Me.Direction
                Case FilingData.BeamData.typEmissionDirection.Uplink
                    node.ImageKey = "BEAMUP"
                    node.SelectedImageKey = "BEAMUP"
                Case FilingData.BeamData.typEmissionDirection.Downlink
                    node.ImageKey = "BEAMDOWN"
                    node.SelectedImageKey = "BEAMDOWN"
            End Select
        End Sub

        ''' <summary>
        ''' Replaces Diagrams with data looked up in the GIMS database for this beam and its notice.
        ''' Without an orbital position, Diagrams is cleared and no query is made. When no database
        ''' is passed, a local GIMSDB is created.
        ''' </summary>
        Public Sub RetrieveBeamData(ByVal noticeID As Integer?, Admin As String, NetworkName As String, ByVal NotificationReason As FilingData.NoticeData.typNotificationReason, ByVal orbPos As Single?, Optional ByVal gimsDatabase As GIMSDB = Nothing)
            If orbPos Is Nothing Then
                Me.Diagrams = Nothing
            Else
                If gimsDatabase Is Nothing Then gimsDatabase = New GIMSDB(GIMSDB.enumDataSource.Local)
                ' A direction other than uplink or downlink leaves this at the GIMS enum's default
                ' value.
                Dim Direction As ITUAPI.GIMS.Direction
                Select Case Me.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        Direction = ITUAPI.GIMS.Direction.Uplink
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        Direction = ITUAPI.GIMS.Direction.Downlink
                End Select

                'Get Notification Reason.
                Dim eventCode As String = ""
                ' Maps the notification reason to its single-letter event code; reasons not listed
                ' leave eventCode as "".
                Select Case NotificationReason
                    Case FilingData.NoticeData.typNotificationReason.A
                        eventCode = "A"
                    Case FilingData.NoticeData.typNotificationReason.B
                        eventCode = "B"
                    Case FilingData.NoticeData.typNotificationReason.C
                        eventCode = "C"
                    Case FilingData.NoticeData.typNotificationReason.N
                        eventCode = "N"
                    Case FilingData.NoticeData.typNotificationReason.P
                        eventCode = "P"
                    Case FilingData.NoticeData.typNotificationReason.U
                        eventCode = "U"
                End Select

                ' The beam's own name and converted direction key the lookup together with the
                ' notice identifiers and the orbital position.
                Me.Diagrams = New Diagrams_SpaceStation(gimsDatabase, noticeID, Admin, NetworkName, eventCode, Me.BeamName, Direction, orbPos)
            End If
        End Sub

        ''' <summary>
        ''' Sets grid browsability from the show* flags. Diagrams also requires a Geo notice; when
        ''' no handler supplies a notice it is treated as Geo, so the flag alone decides.
        ''' </summary>
        Private Sub UpdateView() Implements gUpdateView.UpdateView
            CommonRoutines.PropertyBrowsable(Me, "Direction", showDirection)
            CommonRoutines.PropertyBrowsable(Me, "BeamName", showBeamName)
            CommonRoutines.PropertyBrowsable(Me, "Gain", showGain)
            CommonRoutines.PropertyBrowsable(Me, "IsSteerable", showIsSteerable)

            Dim objArgs As RequestNoticeEventArgs = New RequestNoticeEventArgs()
            OnRequestNoticeData(objArgs)
            Dim blnGeo As Boolean = True
            If objArgs.objNotice IsNot Nothing Then
                blnGeo = objArgs.objNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo
            End If
            CommonRoutines.PropertyBrowsable(Me, "Diagrams", blnGeo AndAlso showDiagrams)
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            ' Direction is stored as a Byte by GetObjectData and cast back to the enum here; both
            ' sides must keep that type.
            Me.Direction = DirectCast(info.GetValue("1", GetType(Byte)), FilingData.BeamData.typEmissionDirection)
            Me.Direction_Default = DirectCast(info.GetValue("1d", GetType(Byte)), FilingData.BeamData.typEmissionDirection)

            Me.BeamName = DirectCast(info.GetValue("2", GetType(String)), String)
            Me.BeamName_Default = DirectCast(info.GetValue("2d", GetType(String)), String)

            ' The Gain text is rebuilt from the numeric value, so after loading the cell shows the
            ' number; the expression restored into Gain_Maths is only shown once UpdateSelected
            ' selects Gain.
            Me.Gain_Value = DirectCast(info.GetValue("3", GetType(Single?)), Single?)
            Me.Gain_Default = DirectCast(info.GetValue("3d", GetType(Single?)), Single?)
            Me.Gain_Maths = DirectCast(info.GetValue("3m", GetType(String)), String)
            Me.Gain = Me.Gain_Value.ToString

            Me.Diagrams = DirectCast(info.GetValue("4", GetType(Diagrams_SpaceStation)), Diagrams_SpaceStation)
            Me.Diagrams_Default = DirectCast(info.GetValue("4d", GetType(Diagrams_SpaceStation)), Diagrams_SpaceStation)
            ' Key "5" may be absent from a stream; GetValue then throws SerializationException,
            ' and the flag falls back to False instead of failing the whole load.
            Try
                Dim val As Object = info.GetValue("5", GetType(Boolean))
                If Not val Is Nothing AndAlso TypeOf val Is Boolean Then
                    Me.IsSteerable = DirectCast(val, Boolean)
                Else
                    Me.IsSteerable = False
                End If
            Catch ex As SerializationException
                Me.IsSteerable = False
            End Try
            ' The same fallback for the steerable default under key "5d".
            Try
                Dim val As Object = info.GetValue("5d", GetType(Boolean))
                If Not val Is Nothing AndAlso TypeOf val Is Boolean Then
                    Me.IsSteerable_Default = DirectCast(val, Boolean)
                Else
                    Me.IsSteerable_Default = False
                End If
            Catch ex As SerializationException
                Me.IsSteerable_Default = False
            End Try
        End Sub

        ''' <summary>
        ''' Writes each property under a short numbered key, with "d" for the default and "m" for
        ''' the expression; the deserialising constructor must read the same keys with the same
        ''' types. The Gain display text and the show* flags are not written.
        ''' </summary>
        Public Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("1", CByte(Me.Direction))
            info.AddValue("1d", CByte(Me.Direction_Default))

            info.AddValue("2", Me.BeamName)
            info.AddValue("2d", Me.BeamName_Default)

            ' Gain_Value is saved rather than the Gain text, which is rebuilt from it on load.
            info.AddValue("3", Me.Gain_Value)
            info.AddValue("3d", Me.Gain_Default)
            info.AddValue("3m", Me.Gain_Maths)

            info.AddValue("4", Me.Diagrams)
            info.AddValue("4d", Me.Diagrams_Default)

            info.AddValue("5", Me.IsSteerable)
            info.AddValue("5d", Me.IsSteerable_Default)
        End Sub
    End Class
End Class

Partial Public Class Data
    <Serializable>
    Partial Public Class gGroupData
        Implements gUpdateView, ISerializable, ICloneable

        ''' <summary>
        ''' Marked NonSerialized, so it is not saved with the group and is Nothing after
        ''' deserialization unless set again.
        ''' </summary>
        <NonSerialized> Public cData As Object

        ''' <summary>
        ''' GroupID keeps its display text in _GroupID, the parsed integer in GroupID_Value and the
        ''' loaded value in GroupID_Default.
        ''' </summary>
        Private _GroupID As String
        Private GroupID_Default As Integer?
        <DisplayName("Group ID")>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Description("Group Identifier.")>
        Public Property GroupID() As String
            Get
                Return _GroupID
            End Get
            Set(ByVal value As String)
                _GroupID = value
            End Set
        End Property
        Private Function ShouldSerializeGroupID() As Boolean
            Return GroupID_Value.Equals(GroupID_Default)
        End Function
        ''' <summary>
        ''' Restores both the text and the parsed value from the default; a Nothing default gives
        ''' empty text.
        ''' </summary>
        Private Sub ResetGroupID()
            Me.GroupID = GroupID_Default.ToString
            Me.GroupID_Value = Me.GroupID_Default
        End Sub
        ''' <summary>
        ''' Parses the edited text into GroupID_Value: Nothing or "" clears it, an integer is
        ''' stored, and anything else shows a message and returns False with GroupID_Value
        ''' unchanged. Examples: "12" gives 12, "" gives Nothing, and "1.5" is rejected.
        ''' </summary>
        Private Function ValidateUpdateGroupID(objValue As Object) As Boolean
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                GroupID_Value = Nothing
            Else
                Dim tmpValue As Integer
                If Integer.TryParse(objValue.ToString, tmpValue) Then
                    GroupID_Value = tmpValue
                Else
                    MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateGroupID.InvalidFormat",
                               "Invalid Format", frmMessage.enumMessage.typExclamation,
                               $"Group ID must be an integer value.",
                               frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If

            Return True
        End Function
        ''' <summary>
        ''' Sets text, default and parsed value together, as when loading, so the field starts equal
        ''' to its default.
        ''' </summary>
        Private Sub SetGroupID(objValue As Integer?)
            GroupID = objValue.ToString
            GroupID_Default = objValue
            GroupID_Value = objValue
        End Sub
        Private Function GetGroupID() As Integer?
            Return GroupID_Value
        End Function

        ''' <summary>
        ''' Held as a nullable date with no separate text; the nullable converter lets the grid show
        ''' an empty value and clear it.
        ''' </summary>
        Private _RegulatoryDateReceipt As Date?
        Private RegulatoryDateReceipt_Default As Date?
        <DisplayName("Regulatory Date of Receipt")>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Description("The date from which a list of assignments is taken into account according to  provisions of the RR, as appropriate.")>
        <Editor(GetType(DateTimeEditor), GetType(UITypeEditor))>
        <TypeConverterAttribute(GetType(gGroupData.NullableDateTimeConverter))>
        Public Property RegulatoryDateReceipt() As Date?
            Get
                Return _RegulatoryDateReceipt
            End Get
            Set(ByVal value As Date?)
                _RegulatoryDateReceipt = value
            End Set
        End Property
        Private Function ShouldSerializeRegulatoryDateReceipt() As Boolean
            Return RegulatoryDateReceipt.ToString = RegulatoryDateReceipt_Default.ToString()
        End Function
        Private Sub ResetRegulatoryDateReceipt()
            Me.RegulatoryDateReceipt = Me.RegulatoryDateReceipt_Default
        End Sub
        Private Function ValidateUpdateRegulatoryDateReceipt(objValue As Object) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Loading sets the value and its default together.
        ''' </summary>
        Private Sub SetRegulatoryDateReceipt(objValue As Date?)
            RegulatoryDateReceipt = objValue
            RegulatoryDateReceipt_Default = objValue
        End Sub
        Private Function GetRegulatoryDateReceipt() As Date?
            Return RegulatoryDateReceipt
        End Function

        ''' <summary>
        ''' Enum-valued and edited directly, so it needs no text or parsed copy.
        ''' </summary>
        Private _FindingsConformityWithRR As FilingData.GroupData.typFindingsConformityWithRR
        Private FindingsConformityWithRR_Default As FilingData.GroupData.typFindingsConformityWithRR
        <DisplayName("Conformity with RR")>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Description("Findings: conformity with the Radio Regulations.")>
        Public Property FindingsConformityWithRR() As FilingData.GroupData.typFindingsConformityWithRR
            Get
                Return _FindingsConformityWithRR
            End Get
            Set
                _FindingsConformityWithRR = Value
            End Set
        End Property
        Private Function ShouldSerializeFindingsConformityWithRR() As Boolean
            Return Me.FindingsConformityWithRR = Me.FindingsConformityWithRR_Default
        End Function
        Private Sub ResetFindingsConformityWithRR()
            Me.FindingsConformityWithRR = Me.FindingsConformityWithRR_Default
        End Sub
        ''' <summary>
        ''' Accepts the value only when it is of the enum type; anything else shows a message and
        ''' returns False.
        ''' </summary>
        Private Function ValidateUpdateFindingsConformityWithRR(objValue As Object) As Boolean
            If TypeOf (objValue) Is FilingData.GroupData.typFindingsConformityWithRR Then
                Return True
            Else
                MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateFindingsConformityWithRR.InvalidFormat",
                           "Invalid Format", frmMessage.enumMessage.typExclamation,
                           $"Findings: Conformity with RR is of an incorrect format.",
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
        Private Sub SetFindingsConformityWithRR(objValue As FilingData.GroupData.typFindingsConformityWithRR)
            FindingsConformityWithRR = objValue
            FindingsConformityWithRR_Default = objValue
        End Sub
        Private Function GetFindingsConformityWithRR() As FilingData.GroupData.typFindingsConformityWithRR
            Return FindingsConformityWithRR
        End Function

        ''' <summary>
        ''' Same enum pattern as FindingsConformityWithRR: a value and a default, checked by type on
        ''' update.
        ''' </summary>
        Private _Polarisation As FilingData.GroupData.typPolarisation
        Private Polarisation_Default As FilingData.GroupData.typPolarisation
        <DisplayName("Polarisation Type")>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Description("Type of polarization.")>
        Public Property Polarisation() As FilingData.GroupData.typPolarisation
            Get
                Return _Polarisation
            End Get
            Set
                _Polarisation = Value
            End Set
        End Property
        Private Function ShouldSerializePolarisation() As Boolean
            Return Me.Polarisation = Me.Polarisation_Default
        End Function
        Private Sub ResetPolarisation()
            Me.Polarisation = Me.Polarisation_Default
        End Sub
        Private Function ValidateUpdatePolarisation(objValue As Object) As Boolean
            If TypeOf (objValue) Is FilingData.GroupData.typPolarisation Then
                Return True
            Else
                MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdatePolarisation.InvalidFormat",
                           "Invalid Format", frmMessage.enumMessage.typExclamation,
                           $"Polarisation is of an incorrect format.",
                           frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
        Private Sub SetPolarisation(objValue As FilingData.GroupData.typPolarisation)
            Polarisation = objValue
            Polarisation_Default = objValue
        End Sub
        Private Function GetPolarisation() As FilingData.GroupData.typPolarisation
            Return Polarisation
        End Function

        ''' <summary>
        ''' Angle text lives in _PolarisationAngle and the parsed number in PolarisationAngle_Value.
        ''' </summary>
        Private _PolarisationAngle As String
        Private PolarisationAngle_Default As Single?
        <DisplayName("Polarisation Angle")>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Description("Angle of polarisation (only valid for linear polarisation).")>
        Public Property PolarisationAngle() As String
            Get
                Return _PolarisationAngle
            End Get
            Set
                _PolarisationAngle = Value
            End Set
        End Property
        Private Function ShouldSerializePolarisationAngle() As Boolean
            Return Me.PolarisationAngle_Value.Equals(PolarisationAngle_Default)
        End Function
        Private Sub ResetPolarisationAngle()
            Me.PolarisationAngle = Me.PolarisationAngle_Default.ToString()
            Me.PolarisationAngle_Value = Me.PolarisationAngle_Default
        End Sub
        ''' <summary>
        ''' Follows the GroupID parsing rule but with Single, using the current culture's number
        ''' format: "45.5" stores 45.5, "" clears the value and "abc" is rejected.
        ''' </summary>
        Private Function ValidateUpdatePolarisationAngle(objValue As Object) As Boolean
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.PolarisationAngle_Value = Nothing
            Else
                Dim tmpValue As Single
                If Single.TryParse(objValue.ToString, tmpValue) Then
                    Me.PolarisationAngle_Value = tmpValue
                Else
                    MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdatePolarisationAngle.InvalidFormat",
                               "Invalid Format", frmMessage.enumMessage.typExclamation,
                               $"Polarisation Angle must be a numeric value.",
                               frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If

            Return True
        End Function
        ''' <summary>
        ''' Loading sets the text, default and parsed value together.
        ''' </summary>
        Private Sub SetPolarisationAngle(objValue As Single?)
            PolarisationAngle = objValue.ToString
            PolarisationAngle_Default = objValue
            PolarisationAngle_Value = objValue
        End Sub
        Private Function GetPolarisationAngle() As Single?
            Return PolarisationAngle_Value
        End Function

        ''' <summary>
        ''' Noise adds Noise_Maths, an expression kept alongside the display text and the parsed
        ''' value.
        ''' </summary>
        Private _Noise As String
        Private Noise_Default As Integer?
        Private Noise_Maths As String
        <DisplayName("Noise Temperature*")>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Description("Noise Temperature (only used in the uplink).")>
        Public Property Noise() As String
            Get
                Return _Noise
            End Get
            Set
                _Noise = Value
            End Set
        End Property
        Private Function ShouldSerializeNoise() As Boolean
            Return Me.Noise_Value.Equals(Noise_Default)
        End Function
        ''' <summary>
        ''' Reset also clears the expression, so the restored field holds a plain number.
        ''' </summary>
        Private Sub ResetNoise()
            Me.Noise = Me.Noise_Default.ToString()
            Me.Noise_Maths = ""
            Me.Noise_Value = Me.Noise_Default
        End Sub

        ''' <summary>
        ''' MaxPeakPower and ContiguousBW follow the same text, default and expression triple;
        ''' SANumber has text and a default only.
        ''' </summary>
        Private _MaxPeakPower As String
        Private MaxPeakPower_Default As Single?
        Private MaxPeakPower_Maths As String
        Private _ContiguousBW As String
        Private ContiguousBW_Default As Integer?
        Private ContiguousBW_Maths As String
        Private _SANumber As String
        Private SANumber_Default As Integer?

        ''' <summary>
        ''' List-valued fields keep a separate default list beside the current one.
        ''' </summary>
        Private _ServiceClasses As List(Of FilingData.ServiceClassData.typClass)
        Private ServiceClasses_Default As List(Of FilingData.ServiceClassData.typClass)

        Private _Findings As List(Of cFindingData)
        Private Findings_Default As List(Of cFindingData)

    End Class

End Class

End Namespace
