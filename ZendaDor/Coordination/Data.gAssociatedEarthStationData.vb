' Wraps one associated earth station record for editing in a Windows Forms PropertyGrid. Each
' editable property keeps its displayed value, a default captured on load, a show flag and, where
' the text must be parsed, a parsed value. The constructor copies a cAssociatedEarthStationData in
' through the Set routines, which fill current and default together, and
' ToAssociatedEarthStationData copies the current values back out. Grid edits reach
' ValidateUpdate, which sends each one by property name to a validator that either parses the text
' into a Value field or rejects it and restores the old value. UpdateView then turns the show
' flags, and for Location the earth station type, into property visibility.
Imports System.Runtime.Serialization

Namespace Coordination
Partial Public Class Data

    <Serializable()>
    Partial Public Class gAssociatedEarthStationData
        Implements gUpdateView
        Implements ISerializable
        Implements ICloneable

        ''' <summary>
        ''' Excluded from serialization. ToAssociatedEarthStationData sets it to the record it last
        ''' built, and Clone does not copy it, so a clone starts with it empty.
        ''' </summary>
        <NonSerialized()> Public cData As Object

#Region "Parameters"

        ''' <summary>
        ''' Name of the associated earth station.
        ''' </summary>
        <System.ComponentModel.DisplayName("Earth Station Name")>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("Name of the associated earth station.")>
        Public Property EarthStationName As String
        ''' <summary>
        ''' The show flags are public so other code can hide fields before UpdateView applies them;
        ''' ReportVariables also reads them to decide which report keys to emit.
        ''' </summary>
        Public showEarthStationName As Boolean = True
        ''' <summary>
        ''' Captured only by SetEarthStationName, so it holds the name as loaded;
        ''' ResetEarthStationName and ResetValueString read it.
        ''' </summary>
        Private EarthStationName_Default As String

        Private Function ShouldSerializeEarthStationName() As Boolean
            Return ((EarthStationName) = (EarthStationName_Default))
        End Function

        ''' <summary>
        ''' Puts the name back to the value captured when the object was loaded.
        ''' </summary>
        Private Sub ResetEarthStationName()
            EarthStationName = EarthStationName_Default
        End Sub

        ''' <summary>
        ''' Accepts any name, including an empty one, so a name edit never triggers a revert in
        ''' ValidateUpdate.
        ''' </summary>
        Private Function ValidateUpdateEarthStationName(ByVal objValue As Object) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Sets current and default together, which is what makes a freshly loaded object start
        ''' with every value equal to its default.
        ''' </summary>
        Private Sub SetEarthStationName(ByVal objValue As String)
            EarthStationName = objValue
            EarthStationName_Default = objValue
        End Sub

        Private Function GetEarthStationName() As String
            Return EarthStationName
        End Function

        ''' <summary>
        ''' Noise Temperature of the associated earth station.
        ''' </summary>
        <System.ComponentModel.DisplayName("Noise Temperature*")>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("Noise temperature of the associated earth station.")>
        Public Property Noise As String
        ''' <summary>
        ''' Noise holds the text shown in the grid, which may be a maths expression. Noise_Value
        ''' holds the parsed integer that is exported. Noise_Maths keeps the expression text so that
        ''' UpdateSelected can show it again when the cell is selected.
        ''' </summary>
        Public showNoise As Boolean = True
        Private Noise_Default As System.Nullable(Of Integer)
        Private Noise_Maths As String
        Public Noise_Value As System.Nullable(Of Integer)

        Private Function ShouldSerializeNoise() As Boolean
            Return Noise_Value.Equals(Noise_Default)
        End Function

        ''' <summary>
        ''' Restores the loaded integer and drops any stored expression. When the default is an
        ''' empty Nullable, the text becomes "" and the value becomes Nothing.
        ''' </summary>
        Private Sub ResetNoise()
            Noise = Noise_Default.ToString
            Noise_Maths = ""
            Noise_Value = Noise_Default
        End Sub
        ''' <summary>
        ''' Runs after the grid has already written the new text into Noise; this method updates
        ''' only the expression and parsed fields. Returning False makes ValidateUpdate write the
        ''' old text back.
        ''' </summary>
        Private Function ValidateUpdateNoise(ByVal objValue As Object) As Boolean
            ' An empty entry clears the value to Nothing instead of failing, so noise temperature
            ' is optional.
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Noise_Maths = ""
                Noise_Value = Nothing
            Else
                Dim MathsString As String = objValue.ToString

                ' Expressions are evaluated by the shared CommonRoutines parser. Plain text falls
                ' through to Integer.TryParse, so "290" is stored directly and "290.5" as plain
                ' text is rejected.
                If Data.CommonRoutines.IsMathsExpression(MathsString) Then
                    Dim SolutionFromMaths = Data.CommonRoutines.MathsParse(MathsString)
                    ' The result is rounded before the range comparison so that the bounds test
                    ' matches what CInt will produce. For example, 2147483647.4 rounds to
                    ' 2147483647 and is accepted, while 2147483648 is refused.
                    If SolutionFromMaths IsNot Nothing AndAlso Math.Round(SolutionFromMaths.Value) >= Integer.MinValue AndAlso Math.Round(SolutionFromMaths.Value) <= Integer.MaxValue Then
                        ' Keeping the expression text lets UpdateSelected show "the formula"
                        ' rather than the number while the Noise cell is selected.
                        Noise_Maths = MathsString
                        ' CInt rounds a fractional result to the nearest integer, with halves
                        ' going to even: 290.5 becomes 290 and 291.5 becomes 292. A result outside
                        ' the Integer range is rejected above.
                        Noise_Value = CInt(SolutionFromMaths.Value)
                    Else
                        Call Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdateNoise.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Noise Temperature.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    Dim IntNoise As Integer
                    Dim bSuccess As Boolean = Integer.TryParse(MathsString, IntNoise)
                    If bSuccess Then
                        ' A plain integer clears any earlier expression, so the cell then shows
                        ' the number even when it is selected.
                        Noise_Maths = ""
                        Noise_Value = IntNoise
                    Else
                        Call Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdateNoise.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Noise Temperature must be an integer value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' Writes text, default, parsed value and an empty expression together. A Nullable with no
        ''' value gives "" as text, so the grid shows an empty cell.
        ''' </summary>
        Private Sub SetNoise(ByVal objValue As System.Nullable(Of Integer))
            Noise = objValue.ToString
            Noise_Default = objValue
            Noise_Value = objValue
            Noise_Maths = ""
        End Sub

        Private Function GetNoise() As System.Nullable(Of Integer)
            Return Noise_Value
        End Function

        ''' <summary>
        ''' Type of the associated earth station.
        ''' For types other than typical, the location of the earth station is also shown.
        ''' </summary>
        <System.ComponentModel.DisplayName("Type")>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("Type of the associated earth station.")>
        Public Property ESType As FilingData.AssociatedEarthStationData.typAssociatedEarthStation
        ''' <summary>
        ''' ESType has no separate parsed field because the grid hands over the enum value directly.
        ''' </summary>
        Public showESType As Boolean = True
        Private ESType_Default As FilingData.AssociatedEarthStationData.typAssociatedEarthStation

        Private Function ShouldSerializeESType() As Boolean
            Return ((ESType) = (ESType_Default))
        End Function

        Private Sub ResetESType()
            ESType = ESType_Default
        End Sub

        ''' <summary>
        ''' Checks only that the grid delivered a value of the enum type; every member of the enum
        ''' is accepted.
        ''' </summary>
        Private Function ValidateUpdateESType(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is FilingData.AssociatedEarthStationData.typAssociatedEarthStation Then
                Return True
            End If

            Call Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdateType.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Earth Station Type is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return False
        End Function

        ''' <summary>
        ''' The type also decides in UpdateView whether Location is visible, so callers that change
        ''' it outside the grid need UpdateView to refresh the view.
        ''' </summary>
        Private Sub SetESType(ByVal objValue As FilingData.AssociatedEarthStationData.typAssociatedEarthStation)
            ESType = objValue
            ESType_Default = objValue
        End Sub

        Private Function GetESType() As FilingData.AssociatedEarthStationData.typAssociatedEarthStation
            Return ESType
        End Function


        ''' <summary>
        ''' Location of the associated earth station (not used for typical earth stations).
        ''' </summary>
        <System.ComponentModel.DisplayName("Location")>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("Location of the associated earth station (not needed for typical earth stations).")>
        <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
        Public Property Location As StringPoint
        ''' <summary>
        ''' Location is a StringPoint holding the longitude and latitude text shown in the grid.
        ''' Location_Value is the parsed point, with X as longitude and Y as latitude, and it is
        ''' Nothing when both are empty.
        ''' </summary>
        Public showLocation As Boolean = True
        Private Location_Default As System.Nullable(Of System.Drawing.PointF)
        Public Location_Value As System.Nullable(Of System.Drawing.PointF)

        Private Function ShouldSerializeLocation() As Boolean
            Return Location_Value.Equals(Location_Default)
        End Function

        ''' <summary>
        ''' Builds a new StringPoint from the default so that the grid edits a fresh object, and
        ''' resets the parsed point to match.
        ''' </summary>
        Private Sub ResetLocation()
            Location = New StringPoint(Location_Default)
            Location_Value = Location_Default
        End Sub

        ''' <summary>
        ''' Called for edits to the Longitude sub-field of Location. Clearing longitude while
        ''' latitude text remains keeps the point but sets X to 0. For example, (12.5, 40) becomes
        ''' (0, 40). When latitude is also empty, the point becomes Nothing.
        ''' </summary>
        Private Function ValidateUpdateEarthStationLongitude(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing OrElse objValue.ToString = "") Then
                If Location.Latitude = "" Then
                    Location_Value = Nothing
                Else
                    If Location_Value IsNot Nothing Then
                        Location_Value = New System.Drawing.PointF(0, Location_Value.Value.Y)
                    Else
                        Location_Value = Nothing
                    End If
                End If

                Return True
            Else
                Dim FloatLongitude As Single

                ' The parsed number passes through CorrectLongitude before both the text and the
                ' point are written, so the grid shows the corrected figure and not the typed one.
                If Single.TryParse(objValue.ToString, FloatLongitude) Then
                    FloatLongitude = ZendaDor.Antenna.GlobalRoutines.CorrectLongitude(FloatLongitude)
                    Location.Longitude = FloatLongitude.ToString
                    If Location_Value IsNot Nothing Then
                        Location_Value = New System.Drawing.PointF(FloatLongitude, Location_Value.Value.Y)
                    Else
                        ' When no point exists yet, latitude starts at 0. For example, entering
                        ' longitude 10 first gives (corrected 10, 0) until a latitude is typed.
                        Location_Value = New System.Drawing.PointF(FloatLongitude, 0)
                    End If

                    Return True
                Else
                    Call Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdateEarthStationLongitude.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Earth Station Longitude must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' This mirrors the longitude validator on the Y axis. Clearing latitude zeroes Y, or
        ''' clears the point when the longitude text is also empty. A parsed entry passes through
        ''' CorrectLatitude, and X starts at 0 when no point exists yet.
        ''' </summary>
        Private Function ValidateUpdateEarthStationLatitude(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing OrElse objValue.ToString = "") Then
                If Location.Longitude = "" Then
                    Location_Value = Nothing
                Else
                    If Location_Value IsNot Nothing Then
                        Location_Value = New System.Drawing.PointF(Location_Value.Value.X, 0)
                    Else
                        Location_Value = Nothing
                    End If
                End If

                Return True
            Else
                Dim FloatLatitude As Single

                If Single.TryParse(objValue.ToString, FloatLatitude) Then
                    FloatLatitude = ZendaDor.Antenna.GlobalRoutines.CorrectLatitude(FloatLatitude)
                    Location.Latitude = FloatLatitude.ToString
                    If Location_Value IsNot Nothing Then
                        Location_Value = New System.Drawing.PointF(Location_Value.Value.X, FloatLatitude)
                    Else
                        Location_Value = New System.Drawing.PointF(0, FloatLatitude)
                    End If

                    Return True
                Else
                    Call Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdateEarthStationLatitude.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Earth Station Latitude must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' A Nothing argument yields a StringPoint built from an empty Nullable and a Nothing
        ''' parsed point.
        ''' </summary>
        Private Sub SetLocation(ByVal objValue As System.Nullable(Of System.Drawing.PointF))
            Location = New StringPoint(objValue)
            Location_Default = objValue
            Location_Value = objValue
        End Sub

        Private Function GetLocation() As System.Nullable(Of System.Drawing.PointF)
            Return Location_Value
        End Function


        ''' <summary>
        ''' Earth station co polar antenna.
        ''' </summary>
        <System.ComponentModel.DisplayName("Co-Polar Antenna")>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("Co-Polar Earth station antenna.")>
        <System.ComponentModel.Editor(GetType(Antenna_EarthStationEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <System.ComponentModel.TypeConverter(GetType(Antenna_EarthStationConverter))>
        Public Property CoAntenna As ZendaDor.Antenna_EarthStation.interfaceEarthStationAntenna
        ''' <summary>
        ''' The default is cloned separately from the current antenna, so editing the current
        ''' antenna leaves the default unchanged.
        ''' </summary>
        Public showCoAntenna As Boolean = True
        Private CoAntenna_Default As ZendaDor.Antenna_EarthStation.interfaceEarthStationAntenna

        Private Function ShouldSerializeCoAntenna() As Boolean
            Return CoAntenna.Equals(CoAntenna_Default)
        End Function

        Private Sub ResetCoAntenna()
            ' Clones the default rather than assigning it, so later edits after a reset cannot
            ' alter the stored default.
            CoAntenna = CoAntenna_Default.Clone()
        End Sub

        ''' <summary>
        ''' Only the interface type is checked; the antenna's own fields are edited through
        ''' Antenna_EarthStationEditor.
        ''' </summary>
        Private Function ValidateUpdateCoAntenna(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is ZendaDor.Antenna_EarthStation.interfaceEarthStationAntenna Then
                Return True
            End If

            Call Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdateCoAntenna.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Co-Polar Antenna is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return False
        End Function

        ''' <summary>
        ''' Clones twice so that the loaded antenna, the current value and the default are three
        ''' separate objects. Calling Clone means the argument must not be Nothing.
        ''' </summary>
        Private Sub SetCoAntenna(ByVal objValue As ZendaDor.Antenna_EarthStation.interfaceEarthStationAntenna)
            CoAntenna = objValue.Clone()
            CoAntenna_Default = objValue.Clone()
        End Sub

        Private Function GetCoAntenna() As ZendaDor.Antenna_EarthStation.interfaceEarthStationAntenna
            Return CoAntenna
        End Function

        ''' <summary>
        ''' SE Reference Situation
        ''' </summary>
        <System.ComponentModel.DisplayName("SE Reference Situation")>
        <System.ComponentModel.ReadOnly(False)>
        <System.ComponentModel.Browsable(True)>
        <System.ComponentModel.Description("Single-Entry Reference Situation for Appendix 30B Test Points.")>
        Public Property RefSitSE As String
        ''' <summary>
        ''' RefSitSE is the grid text and RefSitSE_Value is the parsed Single. An empty entry leaves
        ''' the value Nothing.
        ''' </summary>
        Public showRefSitSE As Boolean = True
        Private RefSitSE_Default As System.Nullable(Of Single)
        Public RefSitSE_Value As System.Nullable(Of Single)

        Private Function ShouldSerializeRefSitSE() As Boolean
            Return RefSitSE_Value.Equals(RefSitSE_Default)
        End Function

        ''' <summary>
        ''' Restores both the text and the parsed value from the loaded default.
        ''' </summary>
        Private Sub ResetRefSitSE()
            RefSitSE = RefSitSE_Default.ToString
            RefSitSE_Value = RefSitSE_Default
        End Sub

        ''' <summary>
        ''' Uses Single.TryParse with the current culture, so the accepted decimal separator follows
        ''' the user's regional settings. An empty entry clears the value and is accepted.
        ''' </summary>
        Private Function ValidateUpdateRefSitSE(ByVal objValue As Object) As Boolean
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                RefSitSE_Value = Nothing
            Else
                Dim SingleRefSitSE As Single
                Dim bSuccess As Boolean = Single.TryParse(objValue.ToString, SingleRefSitSE)

                If bSuccess Then
                    RefSitSE_Value = SingleRefSitSE
                Else
                    Call Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdateRefSitSE.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Single-Entry Reference Situation must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If

            Return True
        End Function

        Private Sub SetRefSitSE(ByVal objValue As System.Nullable(Of Single))
            RefSitSE = objValue.ToString
            RefSitSE_Default = objValue
            RefSitSE_Value = objValue
        End Sub

        Private Function GetRefSitSE() As System.Nullable(Of Single)
            Return RefSitSE_Value
        End Function

#End Region

#Region "Create / ToString / IsVisible"

        ''' <summary>
        ''' Reports the class as visible for every data type; individual fields are hidden through
        ''' HideFieldsByType.
        ''' </summary>
        Public Shared Function IsVisible(ByVal typData As gDataType) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' The empty constructor leaves every value at its type default with all show flags True.
        ''' Clone relies on it and then fills every field itself.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passing Nothing produces the same state as the empty constructor. Otherwise each field
        ''' is loaded through its Set routine, so the loaded values also become the reset defaults.
        ''' </summary>
        Public Sub New(ByVal _data As cAssociatedEarthStationData)
            If _data IsNot Nothing Then
                With _data
                    Call SetEarthStationName(.Name)
                    Call SetNoise(.Noise)
                    Call SetESType(.Type)
                    Call SetLocation(.Location)
                    Call SetCoAntenna(.CoAntenna)
                    Call SetRefSitSE(.RefSitSE)
                End With
            End If
        End Sub

        ''' <summary>
        ''' Reads the current values, not the defaults, through the Get routines, so parsed Value
        ''' fields are exported rather than grid text. The antenna object is passed by reference.
        ''' The result is also kept in cData.
        ''' </summary>
        Public Function ToAssociatedEarthStationData() As cAssociatedEarthStationData
            Dim ESData As New cAssociatedEarthStationData

            With ESData
                .Name = GetEarthStationName()
                .Noise = GetNoise()
                .Type = GetESType()
                .Location = GetLocation()
                .CoAntenna = GetCoAntenna()
                .RefSitSE = GetRefSitSE()
            End With

            cData = ESData
            Return ESData
        End Function

#End Region

#Region "Validate Update / Hide Fields (Create) / Reset / Update / Update View"

        ''' <summary>
        ''' Called from the grid's PropertyValueChanged event after the new value is already in
        ''' place. The validator chosen by property name decides whether it stays. On success the
        ''' view is refreshed; on failure the old value is written back.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As System.Windows.Forms.PropertyValueChangedEventArgs) As Boolean
            Dim objValue = obj.ChangedItem.Value
            Dim bSuccess As Boolean = False

            Select Case obj.ChangedItem.PropertyDescriptor.Name
                Case "EarthStationName" : bSuccess = ValidateUpdateEarthStationName(objValue)
                Case "Noise" : bSuccess = ValidateUpdateNoise(objValue)
                Case "ESType" : bSuccess = ValidateUpdateESType(objValue)
                ' Longitude and Latitude are sub-properties of the Location StringPoint. A field
                ' of either name under another parent leaves bSuccess False, so the change is
                ' reverted.
                Case "Longitude"
                    If obj.ChangedItem.Parent.PropertyDescriptor.Name = "Location" Then
                        bSuccess = ValidateUpdateEarthStationLongitude(objValue)
                    End If
                Case "Latitude"
                    If obj.ChangedItem.Parent.PropertyDescriptor.Name = "Location" Then
                        bSuccess = ValidateUpdateEarthStationLatitude(objValue)
                    End If
                Case "CoAntenna" : bSuccess = ValidateUpdateCoAntenna(objValue)
                Case "RefSitSE" : bSuccess = ValidateUpdateRefSitSE(objValue)
                ' Any property name that has no case is treated as a failure. The user may pick
                ' Contact Support, which sends the property name in the message body.
                Case Else
                    Dim result As frmMessage.enumButton = Main.MessageBox(Nothing, "Coordination.Data.gAssociatedEarthStationData.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False)

                    If result = frmMessage.enumButton.Button2 Then
                        Dim Subject As String = "ZendaDor Support Request"
                        Dim Body As String = "Error Message: " & "Coordination.Data.gAssociatedEarthStationData.ValidateUpdate.UnknownValue" & ". " & "Examined Value: " & "'" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Call Main.ContactSupport(Subject, Body)
                    End If

                    bSuccess = False
            End Select

            If bSuccess Then
                ' Refreshing after success matters most for ESType, because switching to or from
                ' Typical or None changes whether Location is shown.
                Call UpdateView()
            Else
                ' Reverts the change on the object that owns the property. Top-level properties
                ' belong to this class. For nested ones such as Location.Longitude, the owner is
                ' the parent grid item's value, the StringPoint.
                Dim target As Object = Me
                If Not obj.ChangedItem.PropertyDescriptor.ComponentType.IsInstanceOfType(Me) Then target = obj.ChangedItem.Parent.Value
                obj.ChangedItem.PropertyDescriptor.SetValue(target, obj.OldValue)
            End If

            Return bSuccess
        End Function

        Public Sub HideFieldsByType(Optional ByVal typData As gDataType = gDataType.All)
            Select Case typData
                Case gDataType.Appendix8_Victim, gDataType.Appendix8_Interferer
                    showRefSitSE = False
                Case gDataType.CoverI_Victim, gDataType.CoverI_Interferer
                    showRefSitSE = False
                Case gDataType.PFDDownlink_Victim, gDataType.PFDDownlink_Interferer
                    showRefSitSE = False
            End Select

            Call UpdateView()
        End Sub

        ''' <summary>
        ''' Returns the default of the selected property as text for display. Nullable defaults with
        ''' no value give "". Unknown names and grid items without a descriptor give "" too.
        ''' Longitude and Latitude sub-items are not matched, so they also give "".
        ''' </summary>
        Public Function ResetValueString(ByVal obj As System.Windows.Forms.GridItem) As String
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Select Case obj.PropertyDescriptor.Name
                    Case "EarthStationName" : Return EarthStationName_Default
                    Case "Noise" : Return Noise_Default.ToString
                    ' The enum is converted through its TypeConverter so that the text matches
                    ' what the grid shows for the type.
                    Case "ESType" : Return System.ComponentModel.TypeDescriptor.GetConverter(ESType_Default).ConvertToString(ESType_Default)
                    Case "Location" : Return Location_Default.ToString
                    Case "CoAntenna" : Return New Antenna_EarthStationConverter().ConvertToString(CoAntenna_Default)
                    Case "RefSitSE" : Return RefSitSE_Default.ToString
                End Select
            End If

            Return ""
        End Function

        ''' <summary>
        ''' Shows the stored expression only while the Noise cell is selected and an expression
        ''' exists. Any other selection rewrites Noise to the parsed integer, so the expression text
        ''' reappears only on reselection.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As System.Windows.Forms.GridItem)
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Noise" AndAlso Noise_Maths <> "" Then
                Noise = Noise_Maths
            Else
                Noise = Noise_Value.ToString
            End If
        End Sub

        Public Sub UpdateView() Implements gUpdateView.UpdateView
            Call CommonRoutines.PropertyBrowsable(Me, "EarthStationName", showEarthStationName)
            Call CommonRoutines.PropertyBrowsable(Me, "Noise", showNoise)
            Call CommonRoutines.PropertyBrowsable(Me, "ESType", showESType)

            ' Location is forced hidden for None and Typical whatever showLocation says. For any
            ' other type, showLocation decides.
            Select Case ESType
                Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.None, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical
                    Call CommonRoutines.PropertyBrowsable(Me, "Location", False)
                Case Else
                    Call CommonRoutines.PropertyBrowsable(Me, "Location", showLocation)
            End Select

            Call CommonRoutines.PropertyBrowsable(Me, "CoAntenna", showCoAntenna)
            Call CommonRoutines.PropertyBrowsable(Me, "RefSitSE", showRefSitSE)
        End Sub

        ''' <summary>
        ''' Returns the backing field of EarthStationName, the same value as the property, so a tree
        ''' node's text follows the name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _EarthStationName
        End Function

        ''' <summary>
        ''' Maps a property name to a readable label. Some names listed here are not properties of
        ''' this class. Any unmatched name, including an empty one, gets the generic "Earth
        ''' Station".
        ''' </summary>
        Public Function PropertyName(ByVal strProperty As String) As String
            Select Case strProperty
                Case "EarthStationName" : Return "Earth Station Name"
                Case "Gain" : Return "Earth Station Gain"
                Case "Beamwidth" : Return "Earth Station Beamwidth"
                Case "Noise" : Return "Earth Station Noise"
                Case "Diameter" : Return "Earth Station Diameter"
                Case "ESType" : Return "Earth Station Type"
                Case "Location" : Return "Earth Station Location"
                Case "CoPolarRadiationPatternCode" : Return "Earth Station Co Polar Radiation Pattern Code"
                Case "CoAntenna" : Return "Earth Station Co Polar Antenna"
                Case "RefSitSE" : Return "SE Reference Situation"
                Case Else : Return "Earth Station"
            End Select
        End Function

        ''' <summary>
        ''' Builds report placeholders whose keys are preFix followed by a fixed tag, so two
        ''' stations can share a dictionary only under different prefixes. Dictionary.Add throws on
        ''' a repeated key. Values are the grid text, so Noise reports an expression only if it is
        ''' shown at that moment.
        ''' </summary>
        Public Function ReportVariables(Optional ByVal preFix As String = "") As Dictionary(Of String, String)
            Dim Variables As New Dictionary(Of String, String)

            If showEarthStationName Then Call Variables.Add(preFix & "ESNAME", EarthStationName)
            If showNoise Then Call Variables.Add(preFix & "ESNOISE", Noise)
            If showESType Then Call Variables.Add(preFix & "ESTYPE", System.ComponentModel.TypeDescriptor.GetConverter(ESType).ConvertToString(ESType))

            ' Unlike UpdateView, only Typical omits the location here. A type of None still
            ' reports ESLOCATION when showLocation is set.
            Select Case ESType
                Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical
                Case Else : If showLocation Then Call Variables.Add(preFix & "ESLOCATION", Location.ToString)
            End Select

            ' Both antenna keys need CoAntenna to be set whenever showCoAntenna is True. ESGAIN
            ' takes the antenna's maximum gain rather than a stored field.
            If showCoAntenna Then
                Call Variables.Add(preFix & "ESGAIN", CoAntenna.GainMax().ToString)
                Call Variables.Add(preFix & "ESCOANTENNA", CoAntenna.ToString)
            End If

            If showRefSitSE Then Call Variables.Add(preFix & "SEREFSIT", RefSitSE)

            Return Variables
        End Function

        ''' <summary>
        ''' Copies every current, default, parsed and show field, and clones both antennas so the
        ''' copy can be edited independently. Location is rebuilt from the parsed point, and its
        ''' text is then overwritten from the current StringPoint. This keeps typed text that
        ''' differs from the parsed value. cData is not copied.
        ''' </summary>
        Public Function Clone() As gAssociatedEarthStationData
            Return New gAssociatedEarthStationData With {
                .EarthStationName = Me.EarthStationName, .EarthStationName_Default = Me.EarthStationName_Default, .showEarthStationName = Me.showEarthStationName,
                .Noise = Me.Noise, .Noise_Default = Me.Noise_Default, .Noise_Maths = Me.Noise_Maths, .Noise_Value = Me.Noise_Value, .showNoise = Me.showNoise,
                .ESType = Me.ESType, .ESType_Default = Me.ESType_Default, .showESType = Me.showESType,
                .Location = If(Me.Location Is Nothing, Nothing, New StringPoint(Me.Location_Value) With {.Longitude = Me.Location.Longitude, .Latitude = Me.Location.Latitude}), .Location_Default = Me.Location_Default, .Location_Value = Me.Location_Value, .showLocation = Me.showLocation,
                .CoAntenna = Me.CoAntenna.Clone(), .CoAntenna_Default = Me.CoAntenna_Default.Clone(), .showCoAntenna = Me.showCoAntenna,
                .RefSitSE = Me.RefSitSE, .RefSitSE_Default = Me.RefSitSE_Default, .RefSitSE_Value = Me.RefSitSE_Value, .showRefSitSE = Me.showRefSitSE}
        End Function

        ''' <summary>
        ''' Lets callers that use only the ICloneable interface get the same deep copy as the typed
        ''' Clone.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' Tags the node with this object so that selection handlers can recover it. The node text
        ''' comes from ToString, which is the earth station name.
        ''' </summary>
        Public Function ToNode() As System.Windows.Forms.TreeNode
            Return New System.Windows.Forms.TreeNode(ToString) With {.Tag = Me, .ImageKey = "ES_ANTENNA", .SelectedImageKey = "ES_ANTENNA"}
        End Function

        ''' <summary>
        ''' Refreshes the text and tag after an edit such as a rename; the image keys set by ToNode
        ''' are left unchanged.
        ''' </summary>
        Public Sub UpdateNode(ByVal node As System.Windows.Forms.TreeNode)
            node.Text = ToString()
            node.Tag = Me
        End Sub

#End Region

    End Class

End Class

End Namespace
