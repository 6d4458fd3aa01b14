' Extends the downlink PFD form with property-grid support and serialization for the interferer
' input class, and adds a result class that turns one calculated downlink result and its limit
' into rounded, read-only grid values and report text. For the interferer, each grid callback
' reads the parent grid item's name (Notice, Beam, Group, Emiss, or none for top-level properties)
' and sends the request to the matching child object or to the instance itself. gResult takes the
' result, two group objects and a limit in its constructor, builds the gPFD, gPFDd and gPassFail
' views from them, and keeps those inputs so ReportVariables can recompute full-precision values.
' Serialization writes numbered keys that the deserialization constructor must read back under the
' same names.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data

Partial Public Class frmPFD_Downlink
    Inherits frmDock
    Implements frmDockInterface



#Region "Input Classes"
    Partial Public Class gInputDataInterferer
        Implements ISerializable

#Region "Custom Property Grid Methods"
        ''' <summary>
        ''' Tells the grid whether editing a property should trigger a refresh, deciding first by
        ''' the parent item's name and then by the property's own name. Only Notice.OrbitalPosition,
        ''' Beam.Gain, Beam.IsSteerable, Emiss.MaxPower, Emiss.MaxPSD and Emiss.NecessaryBW return
        ''' True. Every Group property, every top-level property and any other parent return False.
        ''' </summary>
        Public Overloads Function RequiresUpdate(ByVal obj As GridItem) As Boolean
            Dim PropName As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            ' Top-level items have no parent descriptor, so ParentName stays empty and the ""
            ' branch below handles them.
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentName
                Case "Notice"
                    Select Case PropName
                        Case "OrbitalPosition" : Return True
                        Case Else : Return False
                    End Select
                Case "Beam"
                    Select Case PropName
                        Case "Gain", "IsSteerable" : Return True
                        Case Else : Return False
                    End Select
                Case "Group" : Return False
                Case "Emiss"
                    Select Case PropName
                        Case "MaxPower", "MaxPSD", "NecessaryBW" : Return True
                        Case Else : Return False
                    End Select
                ' Every branch returns False here; FreqData and Note are listed only to mark them
                ' as the top-level interferer properties.
                Case "" ' Interference
                    Select Case PropName
                        Case "FreqData" : Return False
                        Case "Note" : Return False
                        Case Else : Return False
                    End Select
                Case Else : Return False
            End Select
        End Function
        ''' <summary>
        ''' Builds the undo description for an edited property. For example, preFix "Change" with a
        ''' Beam item named "Gain" gives "Change Interferer " followed by whatever
        ''' gBeamData.PropertyName returns for "Gain". An empty string comes back for
        ''' Notice.OrbitalPosition, for a parent value of an unexpected type, and for unknown names
        ''' or parents.
        ''' </summary>
        Public Overloads Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String
            Dim PropName As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentName
                Case "Notice"
                    If PropName = "OrbitalPosition" Then Return ""
                    ' The type check guards the CType cast, so a parent holding some other object
                    ' yields "" instead of an InvalidCastException.
                    If Not TypeOf obj.Parent.Value Is gNoticeData Then Return ""
                    Return preFix & " Interferer " & CType(obj.Parent.Value, gNoticeData).PropertyName(PropName)
                Case "Beam"
                    If Not TypeOf obj.Parent.Value Is gBeamData Then Return ""
                    Return preFix & " Interferer " & CType(obj.Parent.Value, gBeamData).PropertyName(PropName)
                Case "Group"
                    If Not TypeOf obj.Parent.Value Is gGroupData Then Return ""
                    Return preFix & " Interferer " & CType(obj.Parent.Value, gGroupData).PropertyName(PropName)
                Case "Emiss"
                    If Not TypeOf obj.Parent.Value Is gEmissionData Then Return ""
                    Return preFix & " Interferer " & CType(obj.Parent.Value, gEmissionData).PropertyName(PropName)
                Case "" ' Interference
                    Select Case PropName
                        Case "FreqData"
                            Return preFix & " Interferer Frequency Data"
                        Case "Note"
                            Return preFix & " Interferer Note"
                        Case Else : Return ""
                    End Select
                Case Else : Return ""
            End Select
        End Function
        ''' <summary>
        ''' Passes the grid's question "does this value differ from its default" to the descriptor,
        ''' with the owning object as the component: the child object for nested items and Me for
        ''' top-level ones. A missing item or descriptor, or an unknown parent, answers True.
        ''' </summary>
        Public Overloads Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim ParentName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name

                Select Case ParentName
                    Case "Notice" : Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                    Case "Beam" : Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                    Case "Group" : Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                    Case "Emiss" : Return obj.PropertyDescriptor.ShouldSerializeValue(Emiss)
                    Case "" : Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                    Case Else : Return True
                End Select
            End If
            Return True
        End Function
        ''' <summary>
        ''' Returns the default value as display text. Nested properties are handled by each child's
        ''' own ResetValueString, so this class needs no knowledge of their fields.
        ''' </summary>
        Public Overloads Function ResetValueString(ByVal obj As GridItem) As String
            Dim PropName As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name

            Select Case ParentName
                Case "Notice" : Return Notice.ResetValueString(obj)
                Case "Beam" : Return Beam.ResetValueString(obj)
                Case "Group" : Return Group.ResetValueString(obj)
                Case "Emiss" : Return Emiss.ResetValueString(obj)
                Case "" ' Interferer
                    Select Case PropName
                        ' FreqData's default is formatted through FrequencyConverter, so it reads
                        ' like the converter's text for that property.
                        Case "FreqData" : Return New FrequencyConverter().ConvertToString(FreqData_Default)
                        Case "Note" : Return Note_Default.ToString
                        Case Else : Return ""
                    End Select
                Case Else : Return ""
            End Select
        End Function
        ''' <summary>
        ''' Resets the property on the object that owns it, using the same parent-name routing as
        ''' ShouldSerializeValue. An unknown parent name leaves everything unchanged.
        ''' </summary>
        Public Overloads Sub ResetValue(ByVal obj As GridItem)
            Dim ParentName As String = "" : If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then ParentName = obj.Parent.PropertyDescriptor.Name
            Select Case ParentName
                Case "Notice" : obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam" : obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group" : obj.PropertyDescriptor.ResetValue(Group)
                Case "Emiss" : obj.PropertyDescriptor.ResetValue(Emiss)
                Case "" : obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub

        ''' <summary>
        ''' Subscribes to the Notice object held at the time of the call, so Notice must already be
        ''' assigned. RemoveEventHandlers has to run against that same Notice instance to detach the
        ''' handler.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf Me.MoveOrbitalPositionRoutineLocal
        End Sub
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf Me.MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Re-raises the notice's move event with Me as the sender, so listeners on the interferer
        ''' see the interferer rather than the inner notice object. Derived classes can override
        ''' this to intercept the event.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        ''' <summary>
        ''' Relay target attached in AddEventHandlers; it passes the notice's event arguments
        ''' through unchanged.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub
#End Region

#Region "Property Grid Classes (modExpandableObjectConverter, NoteConverter)"
        ''' <summary>
        ''' Lets any value that implements gUpdateView refresh itself just before the grid lists its
        ''' child properties, so an expanded node shows current values. Other values go straight to
        ''' the base behaviour.
        ''' </summary>
        Public Class modExpandableObjectConverter : Inherits ExpandableObjectConverter
            Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
                If TypeOf (value) Is Coordination.Data.gUpdateView Then
                    CType(value, gUpdateView).UpdateView()
                End If
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class
        ''' <summary>
        ''' Shows a multi-line note as its first line only; for example, "Checked" + vbCrLf + "See
        ''' annex" is shown as "Checked". An empty note, an empty first line, a non-string value or
        ''' a non-string target type all show "(none)".
        ''' </summary>
        Public Class NoteConverter : Inherits TypeConverter
            Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If destinationType Is GetType(System.String) AndAlso TypeOf (value) Is String Then
                    Dim str As String = value
                    ' The split is on CR+LF only, so a note that uses bare LF line breaks is not
                    ' split and is returned as a single piece.
                    Dim sstr() As String = Split(str, vbCrLf)
                    Dim llist As List(Of String) = sstr.ToList

                    If llist Is Nothing OrElse llist.Count = 0 Then Return "(none)"
                    If llist(0) = "" Then Return "(none)"
                    Return llist(0)
                End If

                Return "(none)"
            End Function
        End Class
#End Region

        ''' <summary>
        ''' Restores the fields from the keys that GetObjectData writes; each key string must match
        ''' the one used there exactly.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Notice = info.GetValue("1", GetType(gNoticeData))
            Beam = info.GetValue("2", GetType(gBeamData))
            Group = info.GetValue("3", GetType(gGroupData))
            Emiss = info.GetValue("4", GetType(gEmissionData))
            Note = DirectCast(info.GetValue("5", GetType(String)), String)
            Note_Default = DirectCast(info.GetValue("5d", GetType(String)), String)
            ' Both frequency entries are read inside one Try. If either "6" or "6d" is missing,
            ' the SerializationException sets both to Nothing and loading continues without
            ' frequency data.
            Try
                FreqData = info.GetValue("6", GetType(Frequencies))
                FreqData_Default = info.GetValue("6d", GetType(Frequencies))
            Catch ex As SerializationException : FreqData = Nothing : FreqData_Default = Nothing
            End Try


        End Sub
        ''' <summary>
        ''' Writes the four child objects, the note with its default, and the frequency data with
        ''' its default under short numbered keys. Renaming a key stops streams written under the
        ''' old name from loading into those fields.
        ''' </summary>
        Public Overridable Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)
            info.AddValue("5", Note)
            info.AddValue("5d", Note_Default)
            info.AddValue("6", FreqData)
            info.AddValue("6d", FreqData_Default)
        End Sub
    End Class
#End Region
#Region "Result Class"
    ''' <summary>
    ''' Wraps one downlink PFD calculation, and the limit it is checked against, as read-only grid
    ''' properties rounded to two decimals. The private fields keep the unrounded inputs so reports
    ''' can also show full-precision values.
    ''' </summary>
    <System.Serializable()> _
    Public Class gResult

        Private _PFD As gPFD
        Private _PFDd As gPFDd
        Private _LimitName As String
        Private _LimitRefBW As Single
        Private _PFD_ReferenceBandwidth As Single
        Private _PFDLimit_ReferenceBandwidth As Single
        Private _Pass As gPassFail

        ''' <summary>
        ''' Set only by the four-argument constructor; after the parameterless constructor they stay
        ''' Nothing, so ReportVariables and the limit-based values require the other constructor.
        ''' </summary>
        Private result As PFD_DownlinkGSO.Result
        Private vGroup As cGroupData
        Private iGroup As cGroupData
        Private limit As PFD_Downlink_Limits.interfaceLimit

        <CategoryAttribute("Result"), _
        ReadOnlyAttribute(True), _
        Browsable(True), _
        DisplayName("PFD"), _
        Description("Calculated PFD at the current Earth Station Location dB(W/m²)."), _
        TypeConverterAttribute(GetType(gExpandableObjectConverter))> _
        Public Property PFD() As gPFD
            Get
                Return _PFD
            End Get
            Set(ByVal value As gPFD)
                _PFD = value
            End Set
        End Property
        <CategoryAttribute("Result"), _
        ReadOnlyAttribute(True), _
        Browsable(True), _
        DisplayName("PFDd"), _
        Description("Calculated PFD density at the current Earth Station Location dB(W/(m².Hz))."), _
        TypeConverterAttribute(GetType(gExpandableObjectConverter))> _
        Public Property PFDd() As gPFDd
            Get
                Return _PFDd
            End Get
            Set(ByVal value As gPFDd)
                _PFDd = value
            End Set
        End Property
        <CategoryAttribute("Result"), _
        ReadOnlyAttribute(True), _
        Browsable(True), _
        DisplayName("Limit Name"), _
        Description("Name of the PFD Limit.")> _
        Public Property LimitName() As String
            Get
                Return _LimitName
            End Get
            Set(ByVal value As String)
                _LimitName = value
            End Set
        End Property
        <CategoryAttribute("Result"), _
        ReadOnlyAttribute(True), _
        Browsable(True), _
        DisplayName("Limit Ref. BW"), _
        Description("Limit Reference Bandwidth in kHz.")> _
        Public Property LimitRefBW() As Single
            Get
                Return _LimitRefBW
            End Get
            Set(ByVal value As Single)
                _LimitRefBW = value
            End Set
        End Property
        <CategoryAttribute("Result"), _
        ReadOnlyAttribute(True), _
        Browsable(True), _
        DisplayName("PFD Ref. BW"), _
        Description("Calculated PFD inside the reference bandwidth defined in the associated PFD Limit dB(W/(m².RefBW)).")> _
        Public Property PFD_ReferenceBandwidth() As Single
            Get
                Return _PFD_ReferenceBandwidth
            End Get
            Set(ByVal value As Single)
                _PFD_ReferenceBandwidth = value
            End Set
        End Property
        <CategoryAttribute("Result"), _
        ReadOnlyAttribute(True), _
        Browsable(True), _
        DisplayName("PFD Limit Ref. BW"), _
        Description("PFD Limit inside the reference bandwidth defined in the associated PFD Limit dB(W/(m².RefBW)).")> _
        Public Property PFDLimit_ReferenceBandwidth() As Single
            Get
                Return _PFDLimit_ReferenceBandwidth
            End Get
            Set(ByVal value As Single)
                _PFDLimit_ReferenceBandwidth = value
            End Set
        End Property
        <CategoryAttribute("Result"), _
        ReadOnlyAttribute(True), _
        Browsable(True), _
        DisplayName("Exceed Limit"), _
        Description("Flag indicating whether the calculated PFD exceeds the PFD Limit."), _
        TypeConverterAttribute(GetType(gExpandableObjectConverter))> _
        Public Property Pass() As gPassFail
            Get
                Return _Pass
            End Get
            Set(ByVal value As gPassFail)
                _Pass = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves every property and every input field unset.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Computes all displayed values once, here. Each limit figure is rounded with Math.Round
        ''' to two decimals; for example, a reference-bandwidth PFD of -152.347 is stored as
        ''' -152.35.
        ''' </summary>
        Public Sub New(ByVal _vGroup As cGroupData, ByVal _iGroup As cGroupData, ByVal _result As PFD_DownlinkGSO.Result, ByVal _limit As PFD_Downlink_Limits.interfaceLimit)

            vGroup = _vGroup
            iGroup = _iGroup
            result = _result
            limit = _limit

            ' gPFD and gPFDd keep a reference to the same result object, so their ToString output
            ' reads from it directly.
            PFD = New gPFD(result)
            PFDd = New gPFDd(result)
            LimitName = _limit.ToString
            LimitRefBW = Math.Round(_limit.ReferenceBandwidth(vGroup, iGroup, result), 2)
            PFD_ReferenceBandwidth = Math.Round(_limit.PFDInsideReferenceBandwidth(vGroup, iGroup, result), 2)
            PFDLimit_ReferenceBandwidth = Math.Round(_limit.PFDLimitInsideReferenceBandwidth(vGroup, iGroup, result), 2)
            ' The limit's Delta is passed at full precision. gPassFail keeps it for the Yes/No
            ' decision and rounds only the Delta it displays.
            Pass = New gPassFail(_limit.Delta(vGroup, iGroup, result))

        End Sub

        ''' <summary>
        ''' Builds the report placeholder map. Each quantity appears once under a key holding the
        ''' two-decimal value, and again under the key with a FULL suffix holding the unrounded
        ''' value, taken from the stored result or recomputed from the limit. Every key must stay
        ''' distinct, because Dictionary.Add throws on a repeat.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            ReportVariables = New Dictionary(Of String, String)

            '' PFD
            ReportVariables.Add("PFD", PFD.ToString)
            ReportVariables.Add("PFDFULL", result.PFD.ToString)

            '' PFDd
            ReportVariables.Add("PFDD", PFDd.ToString)
            ReportVariables.Add("PFDDFULL", result.PFDd.ToString)

            '' Path Loss
            ReportVariables.Add("TRANSMITGAIN", PFD.SatelliteGain.ToString)
            ReportVariables.Add("TRANSMITGAINFULL", result.sGain.ToString)
            ReportVariables.Add("SPREADINGLOSS", PFD.SpreadingLoss.ToString)
            ReportVariables.Add("SPREADINGLOSSFULL", result.SpreadingLoss.ToString)
            ' DISTANCE uses the PFD view's rounded path length, which is the same value the PFDd
            ' view holds.
            ReportVariables.Add("DISTANCE", PFD.SpreadingLoss.PathLength.ToString)
            ReportVariables.Add("DISTANCEFULL", result.Distance.ToString)

            '' Limit
            ReportVariables.Add("PFDLIMITNAME", limit.ToString)
            ReportVariables.Add("PFDLIMITREFBW", LimitRefBW.ToString)
            ' The FULL limit entries call the limit methods again with the stored groups and
            ' result, rather than using the rounded properties.
            ReportVariables.Add("PFDLIMITREFBWFULL", limit.ReferenceBandwidth(vGroup, iGroup, result).ToString)
            ReportVariables.Add("PFDINREFBW", PFD_ReferenceBandwidth.ToString)
            ReportVariables.Add("PFDINREFBWFULL", limit.PFDInsideReferenceBandwidth(vGroup, iGroup, result).ToString)
            ReportVariables.Add("PFDLIMITINREFBW", PFDLimit_ReferenceBandwidth.ToString)
            ReportVariables.Add("PFDLIMITINREFBWFULL", limit.PFDLimitInsideReferenceBandwidth(vGroup, iGroup, result).ToString)

            '' Exceed
            ReportVariables.Add("EXCEEDLIMIT", Pass.ToString)
            ReportVariables.Add("PFDDELTA", Pass.Delta.ToString)
            ReportVariables.Add("PFDDELTAFULL", limit.Delta(vGroup, iGroup, result).ToString)
        End Function

        ''' <summary>
        ''' Reports strings as an accepted source type in addition to whatever the base converter
        ''' accepts; the conversion itself is still left to ExpandableObjectConverter.
        ''' </summary>
        Public Class gExpandableObjectConverter : Inherits ExpandableObjectConverter
            Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
                If sourceType Is GetType(String) Then Return True
                Return MyBase.CanConvertFrom(context, sourceType)
            End Function
        End Class

        ''' <summary>
        ''' Breaks the PFD into satellite gain, power and spreading loss for an expandable grid
        ''' node, each rounded to two decimals. ToString shows the total PFD from the stored result;
        ''' for example, a result PFD of -118.4567 displays as "-118.46".
        ''' </summary>
        <System.Serializable()> _
        Public Class gPFD

            Private _SatelliteGain As Single
            Private _Power As Single
            Private _SpreadingLoss As dSpreadingLoss

            Private res As PFD_DownlinkGSO.Result

            <DisplayName("Satellite Gain"), _
            ReadOnlyAttribute(True), _
            Description("Satellite gain (dB).")> _
            Public Property SatelliteGain() As Single
                Get
                    Return _SatelliteGain
                End Get
                Set(ByVal value As Single)
                    _SatelliteGain = value
                End Set
            End Property
            <DisplayName("Power"), _
            ReadOnlyAttribute(True), _
            Description("Downlink Power (dBW).")> _
            Public Property Power() As Single
                Get
                    Return _Power
                End Get
                Set(ByVal value As Single)
                    _Power = value
                End Set
            End Property
            <DisplayName("Spreading Loss"), _
            ReadOnlyAttribute(True), _
            Description("Spreading Loss (dB)."), _
            TypeConverterAttribute(GetType(gExpandableObjectConverter))> _
            Public Property SpreadingLoss() As dSpreadingLoss
                Get
                    Return _SpreadingLoss
                End Get
                Set(ByVal value As dSpreadingLoss)
                    _SpreadingLoss = value
                End Set
            End Property

            Public Overrides Function ToString() As String
                Return Math.Round(res.PFD, 2).ToString
            End Function

            ''' <summary>
            ''' The components are copied and rounded once, here. Only ToString reads the stored
            ''' result each time it is called.
            ''' </summary>
            Public Sub New(ByVal result As PFD_DownlinkGSO.Result)
                res = result
                SatelliteGain = Math.Round(result.sGain, 2)
                Power = Math.Round(result.Power, 2)
                SpreadingLoss = New dSpreadingLoss
                SpreadingLoss.PathLength = Math.Round(result.Distance, 2)
                SpreadingLoss.L = Math.Round(result.SpreadingLoss, 2)
            End Sub

            ''' <summary>
            ''' Spreading-loss node whose collapsed text is the loss L and whose child row is the
            ''' path length. L is a public field rather than a property, so the grid lists only
            ''' PathLength beneath it.
            ''' </summary>
            <System.Serializable()> _
            Public Class dSpreadingLoss
                Private _PathLength As Single
                Public L As Single
                <DisplayName("Path Length"), _
                ReadOnlyAttribute(True), _
                Description("Path Length (km).")> _
                Public Property PathLength() As Single
                    Get
                        Return _PathLength
                    End Get
                    Set(ByVal value As Single)
                        _PathLength = value
                    End Set
                End Property
                Public Overrides Function ToString() As String
                    Return L.ToString
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Has the same layout as gPFD, with power replaced by power spectral density. Its text is
        ''' the result's PFD density rounded to two decimals.
        ''' </summary>
        <System.Serializable()> _
        Public Class gPFDd

            Private _SatelliteGain As Single
            Private _PSD As Single
            Private _SpreadingLoss As dSpreadingLoss

            Private res As PFD_DownlinkGSO.Result

            <DisplayName("Satellite Gain"), _
            ReadOnlyAttribute(True), _
            Description("Satellite gain (dB).")> _
            Public Property SatelliteGain() As Single
                Get
                    Return _SatelliteGain
                End Get
                Set(ByVal value As Single)
                    _SatelliteGain = value
                End Set
            End Property
            <DisplayName("PSD"), _
            ReadOnlyAttribute(True), _
            Description("Downlink Power Spectral Density (dBW/Hz).")> _
            Public Property PSD() As Single
                Get
                    Return _PSD
                End Get
                Set(ByVal value As Single)
                    _PSD = value
                End Set
            End Property
            <DisplayName("Spreading Loss"), _
            ReadOnlyAttribute(True), _
            Description("Spreading Loss (dB)."), _
            TypeConverterAttribute(GetType(gExpandableObjectConverter))> _
            Public Property SpreadingLoss() As dSpreadingLoss
                Get
                    Return _SpreadingLoss
                End Get
                Set(ByVal value As dSpreadingLoss)
                    _SpreadingLoss = value
                End Set
            End Property

            Public Overrides Function ToString() As String
                Return Math.Round(res.PFDd, 2).ToString
            End Function

            ''' <summary>
            ''' Rounds the same gain, distance and spreading-loss values as gPFD's constructor, so
            ''' the two views agree on those rows.
            ''' </summary>
            Public Sub New(ByVal result As PFD_DownlinkGSO.Result)
                res = result
                SatelliteGain = Math.Round(result.sGain, 2)
                PSD = Math.Round(result.PSD, 2)
                SpreadingLoss = New dSpreadingLoss
                SpreadingLoss.PathLength = Math.Round(result.Distance, 2)
                SpreadingLoss.L = Math.Round(result.SpreadingLoss, 2)
            End Sub

            ''' <summary>
            ''' Same shape as gPFD's nested class, but it is a distinct type, so a change to one
            ''' does not affect the other.
            ''' </summary>
            <System.Serializable()> _
            Public Class dSpreadingLoss
                Private _PathLength As Single
                Public L As Single
                <DisplayName("Path Length"), _
                ReadOnlyAttribute(True), _
                Description("Path Length (km).")> _
                Public Property PathLength() As Single
                    Get
                        Return _PathLength
                    End Get
                    Set(ByVal value As Single)
                        _PathLength = value
                    End Set
                End Property
                Public Overrides Function ToString() As String
                    Return L.ToString
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Holds the delta from the limit comparison: Delta is the two-decimal value shown in the
        ''' grid, and _deltaValue is the exact value.
        ''' </summary>
        <System.Serializable()> _
        Public Class gPassFail

            Private _Delta As Single
            <DisplayName("Delta"), _
            ReadOnlyAttribute(True), _
            Description("Difference between the calculated PFD and PFD limit inside the reference bandwidth defined by the limit dB(W/(m².RefBW)).")> _
            Public Property Delta() As Single
                Get
                    Return _Delta
                End Get
                Set(ByVal value As Single)
                    _Delta = value
                End Set
            End Property
            Private _deltaValue As Double

            Public Sub New(ByVal _delta As Double)
                _deltaValue = _delta
                Delta = Math.Round(_deltaValue, 2)
            End Sub

            ''' <summary>
            ''' The text follows the sign of the unrounded delta: a negative value gives "Yes", and
            ''' zero or a positive value gives "No". For example, -0.004 displays a Delta of 0 yet
            ''' still reads "Yes", because rounding applies only to the displayed number.
            ''' </summary>
            Public Overrides Function ToString() As String
                If _deltaValue < 0 Then
                    Return "Yes"
                Else
                    Return "No"
                End If
            End Function
        End Class
    End Class
#End Region

End Class
