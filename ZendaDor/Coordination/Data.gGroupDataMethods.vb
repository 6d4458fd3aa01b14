' Adds property-grid, report, tree-view, cloning and binary-serialization support to the
' gGroupData partial class, plus the converters and editors its properties can use in a
' PropertyGrid. Each displayed property has a public show flag, read by ReportVariables to decide
' which report keys to emit and by UpdateView to decide which properties stay visible in the grid.
' Numeric properties are kept as display text beside a typed _Value field, and serialization
' stores only the typed field, rebuilding the text when the object is read back. Clone and the
' serialization pair must each cover the same set of fields, or a copy or a reloaded object
' silently loses the fields left out.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Runtime.Serialization
Imports System.Windows.Forms.Design

Namespace Coordination
Partial Public Class Data
    Partial Public Class gGroupData
        Implements gUpdateView, ISerializable, ICloneable

        ''' <summary>
        ''' Show flags start True, so every property is visible and reported until something clears
        ''' the flag; Browsable(False) keeps these public fields out of the grid themselves.
        ''' </summary>
        <Browsable(False)> Public showGroupID As Boolean = True
        ''' <summary>
        ''' Typed twin of the GroupID text; the serialization constructor rebuilds GroupID from this
        ''' field, so the two must be kept in step for a saved group ID to survive a reload.
        ''' </summary>
        <Browsable(False)> Public GroupID_Value As Integer?

        <Browsable(False)> Public showRegulatoryDateReceipt As Boolean = True

        <Browsable(False)> Public showFindingsConformityWithRR As Boolean = True

        <Browsable(False)> Public showPolarisation As Boolean = True

        <Browsable(False)> Public showPolarisationAngle As Boolean = True
        ''' <summary>
        ''' Typed twin of PolarisationAngle, used in the same way as GroupID_Value when
        ''' deserializing.
        ''' </summary>
        <Browsable(False)> Public PolarisationAngle_Value As Single?

        <Browsable(False)> Public showNoise As Boolean = True
        ''' <summary>
        ''' Typed twin of Noise; Noise_Maths travels beside it in Clone and serialization.
        ''' </summary>
        <Browsable(False)> Public Noise_Value As Integer?

        <Browsable(False)> Public showMaxPeakPower As Boolean = True
        <Browsable(False)> Public MaxPeakPower_Value As Single?

        <Browsable(False)> Public showContiguousBW As Boolean = True
        <Browsable(False)> Public ContiguousBW_Value As Integer?

        <Browsable(False)> Public showSANumber As Boolean = True
        <Browsable(False)> Public SANumber_Value As Integer?

        <Browsable(False)> Public showServiceClasses As Boolean = True

        <Browsable(False)> Public showFindings As Boolean = True

        ''' <summary>
        ''' Maps an internal property name to the caption shown to users; the strings in the Case
        ''' labels must match the property names used in UpdateView.
        ''' </summary>
        Public Function PropertyName(ByVal strProperty As String) As String
            Select Case strProperty
                Case "GroupID" : Return "Group ID"                                        'CHANGE M720
                Case "RegulatoryDateReceipt" : Return "Regulatory Date of Receipt"        'CHANGE M720
                Case "FindingsConformityWithRR" : Return "Findings Confirmity with RR"    'CHANGE M720
                Case "Polarisation" : Return "Polarisation"
                Case "PolarisationAngle" : Return "Polarisation Angle"
                Case "Noise" : Return "Satellite Noise Temperature"
                Case "MaxPeakPower" : Return "Max Peak Power"
                Case "ContiguousBW" : Return "Contiguous Bandwidth"                        'change V900
                Case "SANumber" : Return "Service Area Number"
                Case "ServiceClasses" : Return "Service Classes"
                Case "Findings" : Return "Findings"
                ' Any name not listed, including an empty string, falls back to the generic
                ' caption "Group".
                Case Else : Return "Group"
            End Select
        End Function

        ''' <summary>
        ''' Builds a key-to-text map for report substitution, adding only the entries whose show
        ''' flag is set. Every key is preFix plus a fixed upper-case name, so one call can never add
        ''' a key twice; callers can merge several groups into one dictionary by giving each a
        ''' different prefix, for example "G1_" gives "G1_GROUPID".
        ''' </summary>
        Public Function ReportVariables(Optional ByVal preFix As String = "") As Dictionary(Of String, String)
            Dim lst As New Dictionary(Of String, String)
            If showGroupID Then
                lst.Add(preFix & "GROUPID", GroupID)
            End If
            If showRegulatoryDateReceipt Then
                ' A missing receipt date still emits both keys, as "(none)", so report fields that
                ' use them are always filled when the flag is on.
                If Me.RegulatoryDateReceipt.HasValue Then
                    lst.Add(preFix & "DATERECEIPTSHORT", Me.RegulatoryDateReceipt.Value.ToShortDateString)
                    lst.Add(preFix & "DATERECEIPTLONG", Me.RegulatoryDateReceipt.Value.ToLongDateString)
                Else
                    lst.Add(preFix & "DATERECEIPTSHORT", "(none)")
                    lst.Add(preFix & "DATERECEIPTLONG", "(none)")
                End If
            End If
            If showFindingsConformityWithRR Then
                ' Enum values are turned into text through their TypeDescriptor converter, so any
                ' display converter attached to the enum type decides the wording rather than the
                ' raw member name.
                lst.Add(preFix & "CONFORMITYWITHRR", TypeDescriptor.GetConverter(Me.FindingsConformityWithRR).ConvertToString(Me.FindingsConformityWithRR))
            End If
            If showPolarisation Then
                lst.Add(preFix & "POLARISATION", TypeDescriptor.GetConverter(Me.Polarisation).ConvertToString(Me.Polarisation))
            End If
            If showPolarisationAngle Then
                lst.Add(preFix & "POLARISATIONANGLE", Me.PolarisationAngle.ToString)
            End If
            If showNoise Then
                lst.Add(preFix & "GROUPNOISE", Me.Noise.ToString)
            End If
            If showMaxPeakPower Then
                lst.Add(preFix & "MAXPEAKPOWER", Me.MaxPeakPower.ToString)
            End If
            If showContiguousBW Then
                lst.Add(preFix & "CONTIGUOUSBW", Me.ContiguousBW.ToString)
            End If
            If showSANumber Then
                lst.Add(preFix & "SANUMBER", Me.SANumber.ToString)
            End If
            If showServiceClasses Then
                Dim strClasses As New List(Of String)
                ' A Nothing list is treated as empty, so the loop runs zero times instead of
                ' failing.
                For Each serviceClass As FilingData.ServiceClassData.typClass In If(Me.ServiceClasses, New List(Of FilingData.ServiceClassData.typClass))
                    strClasses.Add(TypeDescriptor.GetConverter(serviceClass).ConvertToString(serviceClass))
                Next
                ' Classes are joined with ", ", for example two classes give "A, B"; an empty or
                ' missing list gives an empty string, not "(none)".
                lst.Add(preFix & "SERVICECLASSES", Join(strClasses.ToArray, ", "))
            End If
            Return lst
        End Function

        ''' <summary>
        ''' Produces an independent copy: scalar fields, show flags and the _Default and _Maths
        ''' companions are copied field by field, and each list gets a fresh instance so later edits
        ''' to one object's lists do not show in the other.
        ''' </summary>
        Public Function Clone() As gGroupData
            Dim gd As New gGroupData
            With gd
                .GroupID = GroupID
                .GroupID_Default = GroupID_Default
                .GroupID_Value = GroupID_Value
                .showGroupID = showGroupID
                .RegulatoryDateReceipt = RegulatoryDateReceipt
                .RegulatoryDateReceipt_Default = RegulatoryDateReceipt_Default
                .showRegulatoryDateReceipt = showRegulatoryDateReceipt
                .FindingsConformityWithRR = FindingsConformityWithRR
                .FindingsConformityWithRR_Default = FindingsConformityWithRR_Default
                .showFindingsConformityWithRR = showFindingsConformityWithRR
                .Polarisation = Polarisation
                .Polarisation_Default = Polarisation_Default
                .showPolarisation = showPolarisation
                .PolarisationAngle = PolarisationAngle
                .PolarisationAngle_Default = PolarisationAngle_Default
                .PolarisationAngle_Value = PolarisationAngle_Value
                .showPolarisationAngle = showPolarisationAngle
                .Noise = Noise
                .Noise_Default = Noise_Default
                .Noise_Maths = Noise_Maths
                .Noise_Value = Noise_Value
                .showNoise = showNoise
                .MaxPeakPower = MaxPeakPower
                .MaxPeakPower_Default = MaxPeakPower_Default
                .MaxPeakPower_Maths = MaxPeakPower_Maths
                .MaxPeakPower_Value = MaxPeakPower_Value
                .showMaxPeakPower = showMaxPeakPower
                .ContiguousBW = ContiguousBW
                .ContiguousBW_Default = ContiguousBW_Default
                .ContiguousBW_Maths = ContiguousBW_Maths
                .ContiguousBW_Value = ContiguousBW_Value
                .showContiguousBW = showContiguousBW
                .SANumber = SANumber
                .SANumber_Default = SANumber_Default
                .SANumber_Value = SANumber_Value
                .showSANumber = showSANumber
                ' Starts from Nothing so that a source with no list yields a clone with no list
                ' rather than an empty one; the entries are enum values, so copying them one by
                ' one is enough.
                .ServiceClasses = Nothing
                If Me.ServiceClasses IsNot Nothing Then
                    .ServiceClasses = New List(Of FilingData.ServiceClassData.typClass)
                    For Each ser As FilingData.ServiceClassData.typClass In Me.ServiceClasses
                        .ServiceClasses.Add(ser)
                    Next
                End If
                .ServiceClasses_Default = Nothing
                If Me.ServiceClasses_Default IsNot Nothing Then
                    .ServiceClasses_Default = New List(Of FilingData.ServiceClassData.typClass)
                    For Each ser As FilingData.ServiceClassData.typClass In Me.ServiceClasses_Default
                        .ServiceClasses_Default.Add(ser)
                    Next
                End If
                ' Findings, unlike service classes, are copied one by one through
                ' cFindingData.Clone, so changing a finding in the copy does not reach the
                ' original's finding objects.
                .Findings = Nothing
                If Me.Findings IsNot Nothing Then
                    .Findings = New List(Of cFindingData)
                    For Each finding As cFindingData In Me.Findings
                        .Findings.Add(finding.Clone)
                    Next
                End If
                .Findings_Default = Nothing
                If Me.Findings_Default IsNot Nothing Then
                    .Findings_Default = New List(Of cFindingData)
                    For Each finding As cFindingData In Me.Findings_Default
                        .Findings_Default.Add(finding.Clone)
                    Next
                End If
            End With
            Return gd
        End Function

        ''' <summary>
        ''' Explicit ICloneable member that forwards to the strongly typed Clone, which callers can
        ''' use without casting from Object.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

        ''' <summary>
        ''' Creates a tree node whose Tag points back at this object; the "GROUP" key is looked up
        ''' in the TreeView's ImageList for both normal and selected states.
        ''' </summary>
        Public Function ToNode() As TreeNode
            Return New TreeNode(Me.ToString) With {
                .Tag = Me,
                .ImageKey = "GROUP",
                .SelectedImageKey = "GROUP"
            }
        End Function

        ''' <summary>
        ''' Refreshes an existing node after edits, since the node text is a snapshot of ToString
        ''' taken when the node was built.
        ''' </summary>
        Public Sub UpdateNode(ByVal node As TreeNode)
            node.Text = Me.ToString
            node.Tag = Me
        End Sub

        ''' <summary>
        ''' Passes each show flag, with its property name, to CommonRoutines.PropertyBrowsable, so
        ''' the PropertyGrid visibility of each property follows its flag; it has to run again after
        ''' a flag changes for the grid to follow.
        ''' </summary>
        Private Sub UpdateView() Implements gUpdateView.UpdateView
            CommonRoutines.PropertyBrowsable(Me, "GroupID", Me.showGroupID)
            CommonRoutines.PropertyBrowsable(Me, "RegulatoryDateReceipt", Me.showRegulatoryDateReceipt)
            CommonRoutines.PropertyBrowsable(Me, "FindingsConformityWithRR", Me.showFindingsConformityWithRR)
            CommonRoutines.PropertyBrowsable(Me, "Polarisation", Me.showPolarisation)
            CommonRoutines.PropertyBrowsable(Me, "PolarisationAngle", Me.showPolarisationAngle)
            CommonRoutines.PropertyBrowsable(Me, "Noise", Me.showNoise)
            CommonRoutines.PropertyBrowsable(Me, "MaxPeakPower", Me.showMaxPeakPower)
            CommonRoutines.PropertyBrowsable(Me, "ContiguousBW", Me.showContiguousBW)
            CommonRoutines.PropertyBrowsable(Me, "SANumber", Me.showSANumber)
            CommonRoutines.PropertyBrowsable(Me, "ServiceClasses", Me.showServiceClasses)
            CommonRoutines.PropertyBrowsable(Me, "Findings", Me.showFindings)
        End Sub

#Region "Serialization"
        ''' <summary>
        ''' Deserialization constructor, reading the keys written by GetObjectData: a plain number
        ''' is the current value, "d" the default and "m" the maths text.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.GroupID_Value = DirectCast(info.GetValue("1", GetType(Integer?)), Integer?)
            Me.GroupID_Default = DirectCast(info.GetValue("1d", GetType(Integer?)), Integer?)
            ' Nullable.ToString gives an empty string when there is no value, so a missing group
            ' ID comes back as empty text.
            Me.GroupID = Me.GroupID_Value.ToString
            Me.RegulatoryDateReceipt = DirectCast(info.GetValue("2", GetType(Date?)), Date?)
            Me.RegulatoryDateReceipt_Default = DirectCast(info.GetValue("2d", GetType(Date?)), Date?)
            ' Enums are stored as a single Byte by GetObjectData, so they are read as Byte and
            ' cast back; an enum with more than 255 members would not round-trip.
            Me.FindingsConformityWithRR = DirectCast(info.GetValue("3", GetType(Byte)), FilingData.GroupData.typFindingsConformityWithRR)
            Me.FindingsConformityWithRR_Default = DirectCast(info.GetValue("3d", GetType(Byte)), FilingData.GroupData.typFindingsConformityWithRR)
            Me.Polarisation = DirectCast(info.GetValue("4", GetType(Byte)), FilingData.GroupData.typPolarisation)
            Me.Polarisation_Default = DirectCast(info.GetValue("4d", GetType(Byte)), FilingData.GroupData.typPolarisation)
            Me.PolarisationAngle_Value = DirectCast(info.GetValue("5", GetType(Single?)), Single?)
            Me.PolarisationAngle_Default = DirectCast(info.GetValue("5d", GetType(Single?)), Single?)
            Me.PolarisationAngle = Me.PolarisationAngle_Value.ToString
            Me.Noise_Value = DirectCast(info.GetValue("6", GetType(Integer?)), Integer?)
            Me.Noise_Default = DirectCast(info.GetValue("6d", GetType(Integer?)), Integer?)
            Me.Noise_Maths = DirectCast(info.GetValue("6m", GetType(String)), String)
            Me.Noise = Me.Noise_Value.ToString
            Me.SANumber_Value = DirectCast(info.GetValue("7", GetType(Integer?)), Integer?)
            Me.SANumber_Default = DirectCast(info.GetValue("7d", GetType(Integer?)), Integer?)
            Me.SANumber = Me.SANumber_Value.ToString
            ' Service classes are read as Object and type-tested, so a null entry or one of
            ' another type leaves the property Nothing instead of throwing; a matching list is
            ' copied into a new list.
            Dim o As Object = info.GetValue("8", GetType(Object))
            If TypeOf o Is List(Of FilingData.ServiceClassData.typClass) Then
                Me.ServiceClasses = New List(Of FilingData.ServiceClassData.typClass)
                For Each s As FilingData.ServiceClassData.typClass In DirectCast(o, List(Of FilingData.ServiceClassData.typClass))
                    Me.ServiceClasses.Add(s)
                Next
            Else
                Me.ServiceClasses = Nothing
            End If
            o = info.GetValue("8d", GetType(Object))
            If TypeOf o Is List(Of FilingData.ServiceClassData.typClass) Then
                Me.ServiceClasses_Default = New List(Of FilingData.ServiceClassData.typClass)
                For Each s As FilingData.ServiceClassData.typClass In DirectCast(o, List(Of FilingData.ServiceClassData.typClass))
                    Me.ServiceClasses_Default.Add(s)
                Next
            Else
                Me.ServiceClasses_Default = Nothing
            End If
            ' GetValue throws SerializationException when a key is absent, so a stream without
            ' findings loads with Findings set to Nothing rather than failing.
            Try
                o = info.GetValue("9", GetType(List(Of cFindingData)))
                If o IsNot Nothing AndAlso TypeOf o Is List(Of cFindingData) Then
                    Me.Findings = CType(o, List(Of cFindingData))
                Else
                    Me.Findings = Nothing
                End If
            Catch ex As SerializationException
                Me.Findings = Nothing
            End Try
            Try
                o = info.GetValue("9d", GetType(List(Of cFindingData)))
                If o IsNot Nothing AndAlso TypeOf o Is List(Of cFindingData) Then
                    Me.Findings_Default = CType(o, List(Of cFindingData))
                Else
                    Me.Findings_Default = Nothing
                End If
            Catch ex As SerializationException
                Me.Findings_Default = Nothing
            End Try
            ' Max peak power and contiguous bandwidth are read under the same guard; if any of the
            ' three keys for a property is missing, all its fields are reset, and its text becomes
            ' empty.
            Try
                Me.MaxPeakPower_Value = DirectCast(info.GetValue("10", GetType(Single?)), Single?)
                Me.MaxPeakPower_Default = DirectCast(info.GetValue("10d", GetType(Single?)), Single?)
                Me.MaxPeakPower_Maths = DirectCast(info.GetValue("10m", GetType(String)), String)
                Me.MaxPeakPower = Me.MaxPeakPower_Value.ToString
            Catch ex As SerializationException
                Me.MaxPeakPower_Value = Nothing
                Me.MaxPeakPower_Default = Nothing
                Me.MaxPeakPower_Maths = Nothing
                Me.MaxPeakPower = Me.MaxPeakPower_Value.ToString
            End Try
            Try
                Me.ContiguousBW_Value = DirectCast(info.GetValue("11", GetType(Integer?)), Integer?)
                Me.ContiguousBW_Default = DirectCast(info.GetValue("11d", GetType(Integer?)), Integer?)
                Me.ContiguousBW_Maths = DirectCast(info.GetValue("11m", GetType(String)), String)
                Me.ContiguousBW = Me.ContiguousBW_Value.ToString
            Catch ex As SerializationException
                Me.ContiguousBW_Value = Nothing
                Me.ContiguousBW_Default = Nothing
                Me.ContiguousBW_Maths = Nothing
                Me.ContiguousBW = Me.ContiguousBW_Value.ToString
            End Try
        End Sub

        ''' <summary>
        ''' Writes every persisted field under a short numeric key; the key names here and in the
        ''' serialization constructor must match exactly, and a new field needs a new key in both
        ''' places.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("1", Me.GroupID_Value)
            info.AddValue("1d", Me.GroupID_Default)
            info.AddValue("2", Me.RegulatoryDateReceipt)
            info.AddValue("2d", Me.RegulatoryDateReceipt_Default)
            ' CByte narrows the enum to one byte, which is the type the constructor asks for when
            ' reading it back.
            info.AddValue("3", CByte(Me.FindingsConformityWithRR))
            info.AddValue("3d", CByte(Me.FindingsConformityWithRR_Default))
            info.AddValue("4", CByte(Me.Polarisation))
            info.AddValue("4d", CByte(Me.Polarisation_Default))
            info.AddValue("5", Me.PolarisationAngle_Value)
            info.AddValue("5d", Me.PolarisationAngle_Default)
            info.AddValue("6", Me.Noise_Value)
            info.AddValue("6d", Me.Noise_Default)
            info.AddValue("6m", Me.Noise_Maths)
            info.AddValue("7", Me.SANumber_Value)
            info.AddValue("7d", Me.SANumber_Default)
            ' The lists themselves are handed to the formatter, so their elements, including each
            ' cFindingData, must be serializable too.
            info.AddValue("8", Me.ServiceClasses)
            info.AddValue("8d", Me.ServiceClasses_Default)
            info.AddValue("9", Me.Findings)
            info.AddValue("9d", Me.Findings_Default)
            info.AddValue("10", Me.MaxPeakPower_Value)
            info.AddValue("10d", Me.MaxPeakPower_Default)
            info.AddValue("10m", Me.MaxPeakPower_Maths)
            info.AddValue("11", Me.ContiguousBW_Value)
            info.AddValue("11d", Me.ContiguousBW_Default)
            info.AddValue("11m", Me.ContiguousBW_Maths)
        End Sub
#End Region

        ''' <summary>
        ''' Formats dates with the short date pattern and turns blank text into Nothing, so the
        ''' receipt date can be cleared by emptying the grid cell.
        ''' </summary>
        Private Class NullableDateTimeConverter
            Inherits StringConverter

            Public Sub New()
            End Sub

            Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is System.DateTime Then
                    Return CType(value, System.DateTime).ToShortDateString
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
                If TypeOf value Is String Then
                    Dim strValue As String = CType(value, String)
                    ' An empty string means "no date", giving Nothing instead of a parse failure.
                    If strValue = "" Then
                        Return Nothing
                    End If
                    Dim dateValue As DateTime
                    If System.DateTime.TryParse(strValue, dateValue) Then
                        Return dateValue
                    End If
                    ' Text that does not parse falls back to the edited object's current receipt
                    ' date, so a typing mistake leaves the stored value unchanged; for example
                    ' "31/31" returns whatever date was there before.
                    If TypeOf context.Instance Is gGroupData Then
                        Return DirectCast(context.Instance, gGroupData).RegulatoryDateReceipt
                    End If
                    Return Nothing
                End If
                Return MyBase.ConvertFrom(context, culture, value)
            End Function
        End Class

        'CHANGE M720
        Public Class typClassListConverter
            Inherits TypeConverter

            ''' <summary>
            ''' Shows a service-class list as one comma-separated line, asking ClassTypeConverter
            ''' for each class's text; any other value or target type goes to the base
            ''' TypeConverter.
            ''' </summary>
            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If (destinationType Is GetType(String) AndAlso TypeOf value Is List(Of FilingData.ServiceClassData.typClass)) Then
                    Dim strList As New List(Of String)
                    Dim classConverter As New FilingData.ServiceClassData.ClassTypeConverter
                    For Each serviceClass As FilingData.ServiceClassData.typClass In CType(value, List(Of FilingData.ServiceClassData.typClass))
                        strList.Add(classConverter.ConvertTo(serviceClass, GetType(String)).ToString)
                    Next
                    Return Join(strList.ToArray, ", ")
                Else
                    Return MyBase.ConvertTo(context, culture, value, destinationType)
                End If
            End Function
        End Class

        'CHANGE M720
        Public Class typClassListEditor
            Inherits UITypeEditor
            Implements IDisposable

            ''' <summary>
            ''' One CheckedListBox is created per editor and reused for every drop-down, so its
            ''' items are cleared and rebuilt on each edit and it is released in Dispose.
            ''' </summary>
            Private listBox As CheckedListBox

            Public Sub New()
                listBox = New CheckedListBox
                listBox.BorderStyle = BorderStyle.None
                listBox.CheckOnClick = True
            End Sub

            ''' <summary>
            ''' Opens a drop-down of every service class with the current ones ticked, then returns
            ''' a new list built from the ticked items once the drop-down closes. Without a context,
            ''' instance, provider or editor service it returns Nothing.
            ''' </summary>
            Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
                If context IsNot Nothing AndAlso context.Instance IsNot Nothing AndAlso provider IsNot Nothing Then
                    Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                    If editorService IsNot Nothing Then
                        ' Convert.ChangeType with a Nothing value gives Nothing, and then every
                        ' class is shown unticked.
                        Dim serviceClasses As List(Of FilingData.ServiceClassData.typClass) = CType(Convert.ChangeType(value, context.PropertyDescriptor.PropertyType), List(Of FilingData.ServiceClassData.typClass))
                        listBox.Items.Clear()
                        ' Lists all members of the enum in declaration order, so ticked items come
                        ' back in that order, not in the order the user ticked them.
                        For Each classType As FilingData.ServiceClassData.typClass In [Enum].GetValues(GetType(FilingData.ServiceClassData.typClass))
                            If serviceClasses IsNot Nothing AndAlso serviceClasses.Contains(classType) = True Then
                                listBox.Items.Add(TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(classType), True)
                            Else
                                listBox.Items.Add(TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertToString(classType), False)
                            End If
                        Next
                        ' DropDownControl blocks until the drop-down is closed, which is why the
                        ' ticked items can be read straight after it.
                        editorService.DropDownControl(listBox)
                        ' Items hold display text, so each ticked item is turned back into an enum
                        ' value with the same converter that produced its text; the converter must
                        ' round-trip that text for the result to match.
                        serviceClasses = New List(Of FilingData.ServiceClassData.typClass)
                        For Each checkedItem As Object In listBox.CheckedItems
                            serviceClasses.Add(CType(TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertFromString(checkedItem.ToString), FilingData.ServiceClassData.typClass))
                        Next
                        value = serviceClasses
                        Return value
                    End If
                End If
                Return Nothing
            End Function

            ''' <summary>
            ''' DropDown makes the grid show an arrow button that hosts the list box under the cell,
            ''' rather than a modal dialog.
            ''' </summary>
            Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
                Return UITypeEditorEditStyle.DropDown
            End Function

            Private disposedValue As Boolean

            ''' <summary>
            ''' Standard dispose pattern: the list box is released only on an explicit Dispose, and
            ''' disposedValue stops a second call from disposing it twice.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.disposedValue Then
                    If disposing Then
                        If Me.listBox IsNot Nothing Then
                            listBox.Dispose()
                        End If
                    End If
                End If
                Me.disposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Me.Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub
        End Class

        ''' <summary>
        ''' Edits the findings list in a modal frmFindingData dialog opened through the grid's
        ''' editor service.
        ''' </summary>
        Private Class typFindingsListEditor
            Inherits UITypeEditor

            Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
                Return UITypeEditorEditStyle.Modal
            End Function

            ''' <summary>
            ''' Returns the value it was given unless the dialog ends with OK, so cancelling keeps
            ''' the old list and anything that is neither a findings list nor Nothing passes through
            ''' untouched.
            ''' </summary>
            Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
                Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
                If editorService IsNot Nothing Then
                    ' A Nothing value is allowed and starts the dialog on a new empty list.
                    If TypeOf value Is List(Of cFindingData) OrElse value Is Nothing Then
                        Dim lstFindings As New List(Of cFindingData)
                        If value IsNot Nothing Then
                            lstFindings = CType(value, List(Of cFindingData))
                        End If
                        Using form As New frmFindingData
                            form.Initialize("Edit Finding Data", lstFindings)
                            ' The current list itself, not a copy, is passed to the form; on OK
                            ' the property takes form.Data as its new value.
                            If editorService.ShowDialog(form) = DialogResult.OK Then
                                value = form.Data
                            End If
                        End Using
                    End If
                End If
                Return value
            End Function
        End Class

        ''' <summary>
        ''' Gives the findings property a fixed summary line in the grid instead of listing every
        ''' finding.
        ''' </summary>
        Private Class typFindingsListConverter
            Inherits TypeConverter

            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If (destinationType Is GetType(String) AndAlso TypeOf value Is List(Of cFindingData)) Then
                    ' An empty list reads "(none)" and any non-empty list reads "Findings
                    ' Reference Information", whatever the count.
                    If CType(value, List(Of cFindingData)).Count = 0 Then
                        Return "(none)"
                    Else
                        Return "Findings Reference Information"
                    End If
                Else
                    ' Every other value or target type, Nothing included, is also shown as
                    ' "(none)", and the base converter is never called.
                    Return "(none)"
                End If
            End Function
        End Class

    End Class

End Class
End Namespace
