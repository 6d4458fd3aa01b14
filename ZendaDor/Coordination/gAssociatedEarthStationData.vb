' Supports editing coordination data in a property grid. The earth-station data class keeps each
' setting as a value and a default, and keeps a formula text for noise. After deserialization it
' rebuilds the display strings from the restored values. Editor and converter classes let the grid
' open modal forms for antennas and frequencies and show each as one line of text. Shared routines
' switch the ReadOnly and Browsable attributes at run time through reflection, and they evaluate
' entries that begin with "=" as formulas.
Namespace Coordination
Partial Public Class Data
    Partial Public Class gAssociatedEarthStationData
        Implements System.Runtime.Serialization.ISerializable
        Implements System.ICloneable
        Implements gUpdateView

#Region "Variables"

#End Region

#Region "ISerializable"
        ''' <summary>
        ''' Deserialization constructor called by the formatter. Each key read here must match one
        ''' that GetObjectData writes, and a key with a d suffix holds the matching default. Display
        ''' strings are not stored in the stream but rebuilt from the restored values.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            EarthStationName = info.GetValue("1", GetType(String))
            EarthStationName_Default = info.GetValue("1d", GetType(String))

            Noise_Value = info.GetValue("4", GetType(System.Nullable(Of Integer)))
            Noise_Default = info.GetValue("4d", GetType(System.Nullable(Of Integer)))
            Noise_Maths = info.GetValue("4m", GetType(String))
            ' The noise text is rebuilt from the stored number, so a null Noise_Value gives an
            ' empty string. The formula text comes back separately under key 4m.
            Noise = Noise_Value.ToString

            ' GetObjectData stores ESType as a Byte, so it is read back as a Byte here.
            ESType = info.GetValue("6", GetType(Byte))
            ESType_Default = info.GetValue("6d", GetType(Byte))

            Location_Value = info.GetValue("7", GetType(System.Nullable(Of PointF)))
            Location_Default = info.GetValue("7d", GetType(System.Nullable(Of PointF)))
            ' A null location gives a StringPoint whose longitude and latitude are both empty
            ' strings.
            Location = New StringPoint(Location_Value)

            CoAntenna = info.GetValue("9", GetType(Antenna_EarthStation.interfaceEarthStationAntenna))
            CoAntenna_Default = info.GetValue("9d", GetType(Antenna_EarthStation.interfaceEarthStationAntenna))

            RefSitSE_Value = info.GetValue("10", GetType(System.Nullable(Of Single)))
            RefSitSE_Default = info.GetValue("10d", GetType(System.Nullable(Of Single)))
            RefSitSE = RefSitSE_Value.ToString
        End Sub
        ''' <summary>
        ''' Writes the same keys the constructor reads. If a field is added or renamed, both places
        ''' must change, because GetValue throws when a stream lacks a requested key.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", EarthStationName)
            info.AddValue("1d", EarthStationName_Default)

            info.AddValue("4", Noise_Value)
            info.AddValue("4d", Noise_Default)
            info.AddValue("4m", Noise_Maths)

            ' The cast makes the stored type match the Byte that the constructor asks for.
            info.AddValue("6", CByte(ESType))
            info.AddValue("6d", CByte(ESType_Default))

            info.AddValue("7", Location_Value)
            info.AddValue("7d", Location_Default)

            info.AddValue("9", CoAntenna)
            info.AddValue("9d", CoAntenna_Default)

            info.AddValue("10", RefSitSE_Value)
            info.AddValue("10d", RefSitSE_Default)
        End Sub
#End Region

#Region "StringPoint"
        ''' <summary>
        ''' Holds a location as two free-text strings so the grid can edit them directly. It is
        ''' marked serializable so a formatter can write it into a stream.
        ''' </summary>
        <Serializable()> _
        Public Class StringPoint
            Private _Longitude As String
            Private _Latitude As String

            <System.ComponentModel.DisplayName("Longitude")> _
            <System.ComponentModel.Description("Longitude (deg E).")> _
            Public Property Longitude() As String
                Get
                    Return _Longitude
                End Get
                Set(ByVal value As String)
                    _Longitude = value
                End Set
            End Property

            <System.ComponentModel.DisplayName("Latitude")> _
            <System.ComponentModel.Description("Latitude (deg N).")> _
            Public Property Latitude() As String
                Get
                    Return _Latitude
                End Get
                Set(ByVal value As String)
                    _Latitude = value
                End Set
            End Property

            ''' <summary>
            ''' X becomes the longitude and Y the latitude, as text formatted with the current
            ''' culture.
            ''' </summary>
            Public Sub New(ByVal obj As System.Nullable(Of PointF))
                If obj.HasValue Then
                    Longitude = obj.Value.X.ToString
                    Latitude = obj.Value.Y.ToString
                Else
                    Longitude = ""
                    Latitude = ""
                End If
            End Sub

            Public Overrides Function ToString() As String
                Dim result As String
                Dim lon As String = _Longitude
                Dim lat As String = _Latitude
                ' For example, longitude "12.5" with an empty latitude gives "12.5 deg E, 0 deg
                ' N". Only when both strings are empty is the result empty.
                If lon = "" AndAlso lat = "" Then
                    result = ""
                Else
                    If lon = "" Then lon = "0"
                    If lat = "" Then lat = "0"
                    result = lon & " deg E, " & lat & " deg N"
                End If
                Return result
            End Function

            ''' <summary>
            ''' Two points are equal only when both strings match exactly, so "1.0" and "1" count as
            ''' different. Any other type falls back to Object's reference equality.
            ''' </summary>
            Public Overrides Function Equals(ByVal obj As Object) As Boolean
                Dim result As Boolean
                If TypeOf obj Is StringPoint Then
                    Dim other As StringPoint = CType(obj, StringPoint)
                    result = other.Longitude = Longitude AndAlso other.Latitude = Latitude
                Else
                    result = MyBase.Equals(obj)
                End If
                Return result
            End Function
        End Class
#End Region

#Region "Antenna Editor"
        ''' <summary>
        ''' Property-grid editor that opens the earth-station antenna form as a modal dialog.
        ''' </summary>
        Private Class Antenna_EarthStationEditor
            Inherits System.Drawing.Design.UITypeEditor

            Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
                Return System.Drawing.Design.UITypeEditorEditStyle.Modal
            End Function

            ''' <summary>
            ''' A null value is replaced by a new built-in antenna only so the form has something to
            ''' show. If the dialog is not confirmed, the original value is returned, and that may
            ''' be Nothing. A value of any other type, or a provider without the editor service, is
            ''' returned unchanged.
            ''' </summary>
            Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
                Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
                If editorService IsNot Nothing Then
                    If TypeOf value Is Antenna_EarthStation.interfaceEarthStationAntenna OrElse value Is Nothing Then
                        Dim antenna As Antenna_EarthStation.interfaceEarthStationAntenna
                        If value Is Nothing Then
                            antenna = New Antenna_EarthStation.BuiltIn()
                        Else
                            antenna = CType(value, Antenna_EarthStation.interfaceEarthStationAntenna)
                        End If
                        Using frm As New frmAntenna_EarthStation()
                            frm.Initialize(True, antenna)
                            If editorService.ShowDialog(frm) = DialogResult.OK Then
                                value = frm.Data
                            End If
                        End Using
                    End If
                End If
                Return value
            End Function
        End Class

        Private Class Antenna_EarthStationConverter
            Inherits System.ComponentModel.TypeConverter

            ''' <summary>
            ''' Shows an antenna as its own ToString text. A non-antenna value, or any target type
            ''' other than String, yields "(none)".
            ''' </summary>
            Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                Dim result As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is Antenna_EarthStation.interfaceEarthStationAntenna Then
                    result = CType(value, Antenna_EarthStation.interfaceEarthStationAntenna).ToString
                Else
                    result = "(none)"
                End If
                Return result
            End Function
        End Class
#End Region
    End Class

#Region "Frequency Editor"
    Public Class FrequencyEditor
        Inherits System.Drawing.Design.UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' Unlike the antenna editor, this one assigns a new Frequencies object to value before the
        ''' form opens. A cancelled dialog therefore returns that new object rather than Nothing.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            If editorService IsNot Nothing Then
                If value Is Nothing OrElse TypeOf value Is Frequencies Then
                    If value Is Nothing Then
                        value = New Frequencies()
                    End If
                    Using frm As New frmFrequencies()
                        frm.Initialize("Edit Frequency Data", CType(value, Frequencies))
                        If editorService.ShowDialog(frm) = DialogResult.OK Then
                            value = frm.Data
                        End If
                    End Using
                End If
            End If
            Return value
        End Function
    End Class

    Public Class FrequencyConverter
        Inherits System.ComponentModel.TypeConverter

        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            Dim result As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is Frequencies Then
                Dim freqs As Frequencies = CType(value, Frequencies)
                ' For example, a range whose minimum is 10700 MHz and maximum is 12750 MHz
                ' displays as "10700 to 12750 MHz". CStr formats both numbers with the current
                ' culture.
                result = CStr(freqs.Minimum(Frequency.enumType.MHz)) & " to " & CStr(freqs.Maximum(Frequency.enumType.MHz)) & " MHz"
            Else
                result = "(none)"
            End If
            Return result
        End Function
    End Class
#End Region

#Region "Common Routines"
    Public Class CommonRoutines
        ''' <summary>
        ''' Changes the ReadOnlyAttribute of the named property by writing its private field through
        ''' reflection. The attribute is looked up through the owner's type rather than the object
        ''' itself, so the change is seen by every user of that attribute object. If the property
        ''' name is not found, the lookup returns Nothing and the call throws.
        ''' </summary>
        Public Shared Sub PropertyReadOnly(ByVal owner As Object, ByVal strProperty As String, ByVal blnReadOnly As Boolean)
            Dim attrib As System.ComponentModel.ReadOnlyAttribute = CType(System.ComponentModel.TypeDescriptor.GetProperties(owner.GetType())(strProperty).Attributes(GetType(System.ComponentModel.ReadOnlyAttribute)), System.ComponentModel.ReadOnlyAttribute)
            ' Tries the field named isReadOnly first, then the backing field of the IsReadOnly
            ' auto-property, and uses whichever the attribute class defines.
            Dim fld As System.Reflection.FieldInfo = If(attrib.GetType.GetField("isReadOnly", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic), attrib.GetType.GetField("<IsReadOnly>k__BackingField", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)) : fld.SetValue(attrib, blnReadOnly)
        End Sub

        ''' <summary>
        ''' Uses the same reflection technique as PropertyReadOnly, here on BrowsableAttribute,
        ''' which shows or hides the named property in the grid.
        ''' </summary>
        Public Shared Sub PropertyBrowsable(ByVal owner As Object, ByVal strProperty As String, ByVal blnBrowsable As Boolean)
            Dim attrib As System.ComponentModel.BrowsableAttribute = CType(System.ComponentModel.TypeDescriptor.GetProperties(owner.GetType())(strProperty).Attributes(GetType(System.ComponentModel.BrowsableAttribute)), System.ComponentModel.BrowsableAttribute)
            ' Tries the field named browsable first, then the backing field of the Browsable
            ' auto-property.
            Dim fld As System.Reflection.FieldInfo = If(attrib.GetType.GetField("browsable", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic), attrib.GetType.GetField("<Browsable>k__BackingField", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)) : fld.SetValue(attrib, blnBrowsable)
        End Sub

        ''' <summary>
        ''' Text counts as a formula when its first character is "=". An empty string returns False
        ''' without calling Substring.
        ''' </summary>
        Public Shared Function IsMathsExpression(ByVal str As String) As Boolean
            Return str.Length > 0 AndAlso str.Substring(0, 1) = "="
        End Function

        ''' <summary>
        ''' Drops the first character and evaluates the rest with the parser in RAD mode. For
        ''' example, "=2*3" evaluates "2*3". The first character is removed without any check, so
        ''' "5+1" would evaluate "+1"; callers should test with IsMathsExpression first. Text of one
        ''' character, such as "=", or an expression the parser rejects, returns Nothing.
        ''' </summary>
        Public Shared Function MathsParse(ByVal str As String) As System.Nullable(Of Double)
            Dim parser As New MathsParser(MathsParser.enumMode.RAD)
            If str.Length > 1 Then
                Dim expression As String = str.Substring(1, str.Length - 1)
                If parser.Evaluate(expression) Then
                    Return New System.Nullable(Of Double)(parser.result)
                End If
            End If
            Return Nothing
        End Function
    End Class
#End Region

#Region "Enums and Interfaces"
    ''' <summary>
    ''' Both category enums are Byte-backed, and each starts with All at 0.
    ''' </summary>
    Public Enum cDataType As Byte
        All = 0
        Appendix8 = 1
        Appendix30B_Annex4 = 2
        CoverI = 3
        PFDDownlink = 4
    End Enum

    ''' <summary>
    ''' Each category other than All and the two GIMS entries comes as a Victim and Interferer pair,
    ''' numbered consecutively from 1 to 8.
    ''' </summary>
    Public Enum gDataType As Byte
        All = 0
        Appendix8_Victim = 1
        Appendix8_Interferer = 2
        Appendix30B_Annex4_Victim = 3
        Appendix30B_Annex4_Interferer = 4
        CoverI_Victim = 5
        CoverI_Interferer = 6
        PFDDownlink_Victim = 7
        PFDDownlink_Interferer = 8
        GIMS = 9
        GIMSBR = 10
    End Enum

    ''' <summary>
    ''' The earth-station data class implements this so callers can ask it to refresh its view.
    ''' </summary>
    Public Interface gUpdateView
        Sub UpdateView()
    End Interface

    ''' <summary>
    ''' Declares a text form of an object that includes its child items.
    ''' </summary>
    Public Interface interfaceData
        Function ToStringWithChildren() As String
    End Interface
#End Region
End Class
End Namespace
