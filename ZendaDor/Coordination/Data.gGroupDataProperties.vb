' Adapts a group record for editing in a WinForms PropertyGrid. Each field has a grid-facing
' string or list property, a typed current value and a default. Some numeric fields also keep the
' maths expression they were entered as. The constructor loads a cGroupData through the Set
' methods, which fill the display text, default and value together, and ToGroupData reads the
' typed values back through the Get methods. After the grid writes a property, ValidateUpdate
' sends the new value to that field's parser, which either updates the typed value or shows a
' message and has the old text put back. The ShouldSerialize, Reset and ResetValueString methods
' work against the defaults, and UpdateSelected chooses whether each expression field shows its
' expression or its evaluated number.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Coordination
Partial Public Class Data

    Partial Public Class gGroupData
        Implements gUpdateView, ISerializable, ICloneable

#Region "Data Handlers"

        ''' <summary>
        ''' Parses the grid text for Noise into Noise_Value, keeping the expression in Noise_Maths
        ''' when one was used. It never touches the display string Noise: ValidateUpdate restores
        ''' that on a False result, and UpdateSelected reformats it later. Every failure path
        ''' returns before Noise_Maths or Noise_Value change, so the previous typed value survives a
        ''' rejected entry.
        ''' </summary>
        Private Function ValidateUpdateNoise(objValue As Object) As Boolean
            ' Blank or Nothing counts as a valid entry that clears both the expression and the
            ' value, leaving the field unset rather than zero.
            If IsNothing(objValue) OrElse objValue.ToString = "" Then
                Noise_Maths = ""
                Noise_Value = Nothing
            Else
                Dim sNoise As String = objValue.ToString

                ' Expression route: the same "Unable to Parse" message covers both a MathsParse
                ' failure and a result whose rounded value falls outside the Integer range.
                If IsMathsExpression(sNoise) Then
                    Dim dblValue As Double? = MathsParse(sNoise)
                    If dblValue.HasValue AndAlso Math.Round(dblValue.Value) >= Integer.MinValue AndAlso Math.Round(dblValue.Value) <= Integer.MaxValue Then
                        Noise_Maths = sNoise
                        ' CInt rounds halves to even, so an expression giving 2.5 stores 2 and one
                        ' giving 3.5 stores 4. Results outside the Integer range are rejected
                        ' before reaching here.
                        Noise_Value = CInt(dblValue.Value)
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateNoise.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Noise Temperature.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    Dim intValue As Integer
                    ' Integer.TryParse with its default style rejects text like "12.0" or "1e3",
                    ' so plain entries must be whole numbers; the expression is cleared so a stale
                    ' one cannot reappear in UpdateSelected.
                    If Integer.TryParse(sNoise, intValue) Then
                        Noise_Maths = ""
                        Noise_Value = intValue
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateNoise.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Noise Temperature must be an integer value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                End If
            End If

            Return True
        End Function
        ''' <summary>
        ''' Loads Noise from a source record: display text, default and current value all take the
        ''' same value and any expression is dropped, so a freshly loaded field compares equal to
        ''' its default. An unset value gives empty display text, as Nullable.ToString returns ""
        ''' when it has no value.
        ''' </summary>
        Private Sub SetNoise(objValue As Integer?)
            Noise = objValue.ToString

            Noise_Default = objValue
            Noise_Value = objValue
            Noise_Maths = ""
        End Sub
        ''' <summary>
        ''' Returns the parsed number, not the display text, which may hold an expression.
        ''' </summary>
        Private Function GetNoise() As Integer?
            Return Noise_Value
        End Function

        ''' <summary>
        ''' The setter stores whatever the grid writes without checking it; parsing into
        ''' MaxPeakPower_Value happens afterwards in ValidateUpdate.
        ''' </summary>
        <DisplayName("Max Peak Power*"), [ReadOnly](False), Browsable(True), Description("Maximum Total Peak Power.")>
        Public Property MaxPeakPower As String
            Get
                Return _MaxPeakPower
            End Get
            Set(value As String)
                _MaxPeakPower = value
            End Set
        End Property
        ''' <summary>
        ''' Returns True when the current value equals the default; Nullable equality makes two
        ''' unset values equal and an unset value unequal to any number. PropertyGrid finds
        ''' ShouldSerialize and Reset methods by their names.
        ''' </summary>
        Private Function ShouldSerializeMaxPeakPower() As Boolean
            Return MaxPeakPower_Value.Equals(MaxPeakPower_Default)
        End Function
        ''' <summary>
        ''' Restores text, value and an empty expression from the default; an unset default gives
        ''' empty text.
        ''' </summary>
        Private Sub ResetMaxPeakPower()
            MaxPeakPower = MaxPeakPower_Default.ToString

            MaxPeakPower_Maths = ""
            MaxPeakPower_Value = MaxPeakPower_Default
        End Sub
        ''' <summary>
        ''' Follows the Noise scheme but for Single: an expression is accepted whenever MathsParse
        ''' returns a value and is narrowed with CSng, so digits beyond Single precision are lost.
        ''' Plain text goes through Single.TryParse, which accepts fractions and exponents and
        ''' follows the current culture's decimal separator.
        ''' </summary>
        Private Function ValidateUpdateMaxPeakPower(objValue As Object) As Boolean
            If IsNothing(objValue) OrElse objValue.ToString = "" Then
                MaxPeakPower_Maths = ""
                MaxPeakPower_Value = Nothing
            Else
                Dim sMaxPeakPower As String = objValue.ToString

                If IsMathsExpression(sMaxPeakPower) Then
                    Dim dblValue As Double? = MathsParse(sMaxPeakPower)
                    If dblValue.HasValue Then
                        MaxPeakPower_Maths = sMaxPeakPower
                        MaxPeakPower_Value = CSng(dblValue.Value)
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateMaxPeakPower.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Max Peak Power.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    Dim sngValue   As Single
                    If Single.TryParse(sMaxPeakPower, sngValue) Then
                        MaxPeakPower_Maths = ""
                        MaxPeakPower_Value = sngValue
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateMaxPeakPower.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Max Peak Power must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                End If
            End If

            Return True
        End Function
        ''' <summary>
        ''' Same loading rule as SetNoise: text, default and value agree and no expression is kept.
        ''' </summary>
        Private Sub SetMaxPeakPower(objValue As Single?)
            MaxPeakPower = objValue.ToString

            MaxPeakPower_Default = objValue
            MaxPeakPower_Value = objValue
            MaxPeakPower_Maths = ""
        End Sub
        ''' <summary>
        ''' Returns the typed value that ToGroupData copies out.
        ''' </summary>
        Private Function GetMaxPeakPower() As Single?
            Return MaxPeakPower_Value
        End Function

        ''' <summary>
        ''' The text is stored unchecked; ValidateUpdateContiguousBW parses it afterwards.
        ''' </summary>
        <DisplayName("Contiguous Bandwidth*"), [ReadOnly](False), Browsable(True), Description("The contiguous bandwidth of the transponder.")>
        Public Property ContiguousBW As String
            Get
                Return _ContiguousBW
            End Get
            Set(value As String)
                _ContiguousBW = value
            End Set
        End Property
        ''' <summary>
        ''' Same equality rule as Max Peak Power, using Nullable(Of Integer).
        ''' </summary>
        Private Function ShouldSerializeContiguousBW() As Boolean
            Return ContiguousBW_Value.Equals(ContiguousBW_Default)
        End Function
        Private Sub ResetContiguousBW()
            ContiguousBW = ContiguousBW_Default.ToString

            ContiguousBW_Maths = ""
            ContiguousBW_Value = ContiguousBW_Default
        End Sub
        ''' <summary>
        ''' Mirrors Noise: integer result, expression allowed, range checked before CInt, failures
        ''' leave the previous value untouched.
        ''' </summary>
        Private Function ValidateUpdateContiguousBW(objValue As Object) As Boolean
            If IsNothing(objValue) OrElse objValue.ToString = "" Then
                ContiguousBW_Maths = ""
                ContiguousBW_Value = Nothing
            Else
                Dim sContiguousBW As String = objValue.ToString

                If IsMathsExpression(sContiguousBW) Then
                    Dim dblValue As Double? = MathsParse(sContiguousBW)
                    If dblValue.HasValue AndAlso Math.Round(dblValue.Value) >= Integer.MinValue AndAlso Math.Round(dblValue.Value) <= Integer.MaxValue Then
                        ContiguousBW_Maths = sContiguousBW
                        ' CInt rounds halves to even, and results outside the Integer range are
                        ' rejected before reaching here, as for Noise.
                        ContiguousBW_Value = CInt(dblValue.Value)
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateContiguousBW.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Contiguous Bandwidth.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    Dim intValue   As Integer
                    ' Plain text must be a whole number, so a fractional bandwidth is only
                    ' accepted through the expression route, where it is rounded as noted below.
                    If Integer.TryParse(sContiguousBW, intValue) Then
                        ContiguousBW_Maths = ""
                        ContiguousBW_Value = intValue
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateContiguousBW.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Contiguous Bandwidth must be an integer value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                End If
            End If

            Return True
        End Function
        ''' <summary>
        ''' Loads text, default and value together and drops any expression.
        ''' </summary>
        Private Sub SetContiguousBW(objValue As Integer?)
            ContiguousBW = objValue.ToString

            ContiguousBW_Default = objValue
            ContiguousBW_Value = objValue
            ContiguousBW_Maths = ""
        End Sub
        Private Function GetContiguousBW() As Integer?
            Return ContiguousBW_Value
        End Function

        ''' <summary>
        ''' The text is stored unchecked and parsed later by ValidateUpdateSANumber.
        ''' </summary>
        <DisplayName("Service Area Number"), [ReadOnly](False), Browsable(True), Description("Number of the service area diagram associated with this group.")>
        Public Property SANumber As String
            Get
                Return _SANumber
            End Get
            Set(value As String)
                _SANumber = value
            End Set
        End Property
        Private Function ShouldSerializeSANumber() As Boolean
            Return SANumber_Value.Equals(SANumber_Default)
        End Function
        ''' <summary>
        ''' SANumber keeps no expression, so reset only restores the text and the value.
        ''' </summary>
        Private Sub ResetSANumber()
            SANumber = SANumber_Default.ToString

            SANumber_Value = SANumber_Default
        End Sub
        ''' <summary>
        ''' Accepts only a plain integer: there is no expression route here, so text another field
        ''' would evaluate is rejected. Blank clears the value.
        ''' </summary>
        Private Function ValidateUpdateSANumber(objValue As Object) As Boolean
            If IsNothing(objValue) OrElse objValue.ToString = "" Then
                SANumber_Value = Nothing
            Else
                Dim sContiguousBW As String = objValue.ToString

                Dim intValue   As Integer
                If Integer.TryParse(sContiguousBW, intValue) Then
                    SANumber_Value = intValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateSANumber.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Service Area Number must be an integer value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If

            Return True
        End Function
        ''' <summary>
        ''' Loads text, default and value from one source value.
        ''' </summary>
        Private Sub SetSANumber(objValue As Integer?)
            SANumber = objValue.ToString

            SANumber_Default = objValue
            SANumber_Value = objValue
        End Sub
        Private Function GetSANumber() As Integer?
            Return SANumber_Value
        End Function

        ''' <summary>
        ''' The list reference is stored directly; the custom editor and converter handle how the
        ''' grid shows and edits it.
        ''' </summary>
        <DisplayName("Service Classes"), [ReadOnly](False), Browsable(True), Description("Classes of service associated with this group."), Editor(GetType(typClassListEditor), GetType(UITypeEditor)), TypeConverter(GetType(typClassListConverter))>
        Public Property ServiceClasses As List(Of FilingData.ServiceClassData.typClass)
            Get
                Return _ServiceClasses
            End Get
            Set(value As List(Of FilingData.ServiceClassData.typClass))
                _ServiceClasses = value
            End Set
        End Property
        ''' <summary>
        ''' Compares the two lists as unordered collections: each class becomes a Byte, both lists
        ''' are sorted, then compared element by element. Nothing and an empty list both give an
        ''' empty list, so they compare equal. Example: current {3,1} and default {1,3} both sort to
        ''' {1,3}, giving True; {1,1,2} against {1,2,2} has equal counts but differs at index 1,
        ''' giving False.
        ''' </summary>
        Private Function ShouldSerializeServiceClasses() As Boolean
            'Get the list of ServiceClasses values, convert to byte and sort
            Dim lsServiceClasses   As New List(Of Byte)
            If Not IsNothing(ServiceClasses) Then
                For Each Value In ServiceClasses
                    lsServiceClasses.Add(Value)
                Next
            End If

            'Get the default list of ServiceClasses values, convert to byte and sort
            Dim lsServiceClasses_Default   As New List(Of Byte)
            If Not IsNothing(ServiceClasses_Default) Then
                For Each Value In ServiceClasses_Default
                    lsServiceClasses_Default.Add(Value)
                Next
            End If

            'If the same number of values
            If lsServiceClasses.Count = lsServiceClasses_Default.Count Then
                lsServiceClasses.Sort()
                lsServiceClasses_Default.Sort()

                'Then compare values to see if the same
                For i As Integer = 0 To lsServiceClasses.Count - 1
                    If lsServiceClasses(i) <> lsServiceClasses_Default(i) Then

                        'Values are different
                        Return False
                    End If
                Next

                'Values are the same
                Return True
            Else

                'Different number of values
                Return False
            End If
        End Function
        ''' <summary>
        ''' Builds a new list instead of assigning ServiceClasses_Default, so later edits to the
        ''' current list cannot change the default.
        ''' </summary>
        Private Sub ResetServiceClasses()
            If IsNothing(ServiceClasses_Default) Then
                ServiceClasses = Nothing
            Else
                ServiceClasses = New List(Of FilingData.ServiceClassData.typClass)
                For Each Value In ServiceClasses_Default
                    ServiceClasses.Add(Value)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Checks only the type, not the contents. Nothing fails because TypeOf on Nothing is
        ''' False, unlike ValidateUpdateFindings, which accepts Nothing.
        ''' </summary>
        Private Function ValidateUpdateServiceClasses(objValue As Object) As Boolean
            If TypeOf (objValue) Is List(Of FilingData.ServiceClassData.typClass) Then
                Return True
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateServiceClasses.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Service Classes are of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
        ''' <summary>
        ''' Fills two separate lists so the current and default lists can diverge, and keeps no
        ''' reference to objValue. objValue must not be Nothing, since the loop enumerates it
        ''' directly.
        ''' </summary>
        Private Sub SetServiceClasses(objValue As List(Of FilingData.ServiceClassData.typClass))
            ServiceClasses = New List(Of FilingData.ServiceClassData.typClass)
            ServiceClasses_Default = New List(Of FilingData.ServiceClassData.typClass)

            For Each Value In objValue
                ServiceClasses.Add(Value)
                ServiceClasses_Default.Add(Value)
            Next
        End Sub
        ''' <summary>
        ''' Returns the live list, so ToGroupData hands this same list object to the cGroupData.
        ''' </summary>
        Private Function GetServiceClasses() As List(Of FilingData.ServiceClassData.typClass)
            Return ServiceClasses
        End Function

        ''' <summary>
        ''' The custom editor and converter handle display; the setter stores the reference as
        ''' given.
        ''' </summary>
        <DisplayName("Findings"), [ReadOnly](False), Browsable(True), Description("Finding reference information associated with this group."), Editor(GetType(typFindingsListEditor), GetType(UITypeEditor)), TypeConverter(GetType(typFindingsListConverter))>
        Public Property Findings As List(Of cFindingData)
            Get
                Return _Findings
            End Get
            Set(value As List(Of cFindingData))
                _Findings = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike ServiceClasses, the comparison keeps order and treats Nothing specially. Both
        ''' Nothing gives True, and only one Nothing gives False, so an empty list against Nothing
        ''' is unequal. Otherwise the counts must match and each pair at the same index must satisfy
        ''' IsEqualTo. Example: [A,B] against [B,A], where A and B differ, returns False at index 0.
        ''' </summary>
        Private Function ShouldSerializeFindings() As Boolean
            If IsNothing(Findings) AndAlso IsNothing(Findings_Default) Then
                Return True
            ElseIf Not IsNothing(Findings) AndAlso Not IsNothing(Findings_Default) Then
                If Findings.Count = Findings_Default.Count Then
                    For i = 0 To Findings.Count - 1
                        If Not Findings(i).IsEqualTo(Findings_Default(i)) Then
                            Return False
                        End If
                    Next

                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Restores from clones so that editing the restored findings does not alter the default
        ''' objects.
        ''' </summary>
        Private Sub ResetFindings()
            If IsNothing(Findings_Default) Then
                Findings = Nothing
            Else
                Findings = New List(Of cFindingData)
                For Each Value In Findings_Default
                    Findings.Add(Value.Clone)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Accepts Nothing or any list of cFindingData; the entries themselves are not inspected.
        ''' </summary>
        Private Function ValidateUpdateFindings(objValue As Object) As Boolean
            If IsNothing(objValue) OrElse TypeOf (objValue) Is List(Of cFindingData) Then
                Return True
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdateFindings.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Findings are of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
        ''' <summary>
        ''' Calls Clone twice per item, so the current list, the default list and the source record
        ''' each hold separate objects. A Nothing source clears both lists.
        ''' </summary>
        Private Sub SetFindings(objValue As List(Of cFindingData))
            If IsNothing(objValue) Then
                Findings = Nothing
                Findings_Default = Nothing
            Else
                Findings = New List(Of cFindingData)
                Findings_Default = New List(Of cFindingData)

                For Each Value In objValue
                    Findings.Add(Value.Clone)
                    Findings_Default.Add(Value.Clone)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns the live list, as GetServiceClasses does.
        ''' </summary>
        Private Function GetFindings() As List(Of cFindingData)
            Return Findings
        End Function

#End Region

#Region "Subs"
        Public Sub New()
            'Creates a new data object
        End Sub
        ''' <summary>
        ''' A Nothing record leaves every field unset. Otherwise each Set call fills the display
        ''' text, default and value for one field, so every loaded field starts equal to its
        ''' default.
        ''' </summary>
        Public Sub New(_data As cGroupData)
            'Converts from a cGroupData object to a gGroupData object.
            If Not IsNothing(_data) Then
                With _data
                    Call SetGroupID(.GroupID)
                    Call SetRegulatoryDateReceipt(.RegulatoryDateReceipt)
                    Call SetFindingsConformityWithRR(.FindingsConfirmityWithRR)
                    Call SetPolarisation(.Polarization)
                    Call SetPolarisationAngle(.PolarizationAngle)
                    Call SetNoise(.Noise)
                    Call SetMaxPeakPower(.MaxPeakPower)
                    Call SetContiguousBW(.ContiguousBandwidth)
                    Call SetSANumber(.SANumber)
                    Call SetServiceClasses(.ServiceClasses)
                    Call SetFindings(.Findings)
                End With
            End If
        End Sub
        ''' <summary>
        ''' Builds the record from the typed values, not the display strings, so expressions are not
        ''' carried over. ServiceClasses and Findings are passed by reference, so the new record
        ''' shares those lists with this object.
        ''' </summary>
        Public Function ToGroupData() As cGroupData
            'Converts from a gGroupData object to a cGroupData object.
            Dim _data As New cGroupData
            With _data
                .GroupID = GetGroupID()
                .RegulatoryDateReceipt = GetRegulatoryDateReceipt()
                .FindingsConfirmityWithRR = GetFindingsConformityWithRR()
                .Polarization = GetPolarisation()
                .PolarizationAngle = GetPolarisationAngle()
                .Noise = GetNoise()
                .MaxPeakPower = GetMaxPeakPower()
                .ContiguousBandwidth = GetContiguousBW()
                .SANumber = GetSANumber()
                .ServiceClasses = GetServiceClasses()
                .Findings = GetFindings()
            End With

            'Update internal data link
            cData = _data

            'Return data
            Return _data
        End Function

        ''' <summary>
        ''' Runs after the grid has already written the new value into the property. The descriptor
        ''' name must match a property name exactly for its parser to run.
        ''' </summary>
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            'Set variables
            Dim objValue                           As Object = obj.ChangedItem.Value
            Dim blnSuccess                         As Boolean = False

            'Validate update for given property
            Select Case obj.ChangedItem.PropertyDescriptor.Name
                Case "GroupID"
                    blnSuccess = ValidateUpdateGroupID(objValue)
                Case "RegulatoryDateReceipt"
                    blnSuccess = ValidateUpdateRegulatoryDateReceipt(objValue)
                Case "FindingsConformityWithRR"
                    blnSuccess = ValidateUpdateFindingsConformityWithRR(objValue)
                Case "Polarisation"
                    blnSuccess = ValidateUpdatePolarisation(objValue)
                Case "PolarisationAngle"
                    blnSuccess = ValidateUpdatePolarisationAngle(objValue)
                Case "Noise"
                    blnSuccess = ValidateUpdateNoise(objValue)
                Case "MaxPeakPower"
                    blnSuccess = ValidateUpdateMaxPeakPower(objValue)
                Case "ContiguousBW"
                    blnSuccess = ValidateUpdateContiguousBW(objValue)
                Case "SANumber"
                    blnSuccess = ValidateUpdateSANumber(objValue)
                Case "ServiceClasses"
                    blnSuccess = ValidateUpdateServiceClasses(objValue)
                Case "Findings"
                    blnSuccess = ValidateUpdateFindings(objValue)
                Case Else
                    'Unknown value for update, show error
                    If Main.MessageBox(Nothing, "Coordination.Data.gGroupData.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strBody As String = "Error Message: Coordination.Data.gGroupData.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"

                        Call Main.ContactSupport(strSubject, strBody)
                    End If
            End Select

            'If validation failed, set back to old value
            If Not blnSuccess Then
                ' Writing the old value back through the descriptor restores only the grid text;
                ' the typed value and expression were never changed on a failed parse.
                obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
            Else
                'Otherwise update the view
                Call Me.UpdateView
            End If

            'Return if update was successful
            Return blnSuccess
        End Function

        ''' <summary>
        ''' Only ever sets flags to False, so calling it twice with different types hides the union
        ''' of both sets. The default All matches no case, hides nothing and just refreshes the
        ''' view. The CoverI types hide only Findings.
        ''' </summary>
        Public Sub HideFieldsByType(Optional typData As ZendaDor.Coordination.Data.gDataType = gDataType.All)
            'Hides fields applicable to the specified data type
            Select Case typData
                Case gDataType.PFDDownlink_Victim, gDataType.PFDDownlink_Interferer
                    showPolarisation = False
                    showPolarisationAngle = False
                    showNoise = False
                    showMaxPeakPower = False
                    showContiguousBW = False

                Case gDataType.Appendix8_Victim, gDataType.Appendix8_Interferer
                    showPolarisationAngle = False
                    showFindings = False
                    showMaxPeakPower = False
                    showContiguousBW = False

                Case gDataType.Appendix30B_Annex4_Victim, gDataType.Appendix30B_Annex4_Interferer
                    showPolarisation = False
                    showPolarisationAngle = False
                    showFindings = False
                    showMaxPeakPower = False
                    showContiguousBW = False

                Case gDataType.CoverI_Victim, gDataType.CoverI_Interferer
                    showFindings = False
            End Select

            'Update view
            Call UpdateView()
        End Sub

        ''' <summary>
        ''' Gives the default as grid text, using the same converters the grid uses for the date,
        ''' enum and list fields. Returns "" when the row or its descriptor is Nothing or the name
        ''' is unknown, and also for an unset nullable default.
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            If Not IsNothing(obj) AndAlso Not IsNothing(obj.PropertyDescriptor) Then
                Select Case obj.PropertyDescriptor.Name
                    Case "GroupID"
                        Return GroupID_Default.ToString
                    Case "RegulatoryDateReceipt"
                        Return New NullableDateTimeConverter().ConvertToString(RegulatoryDateReceipt_Default)
                    Case "FindingsConformityWithRR"
                        Return TypeDescriptor.GetConverter(FindingsConformityWithRR_Default).ConvertToString(FindingsConformityWithRR_Default)
                    Case "Polarisation"
                        Return TypeDescriptor.GetConverter(Polarisation_Default).ConvertToString(Polarisation_Default)
                    Case "PolarisationAngle"
                        Return PolarisationAngle_Default.ToString
                    Case "Noise"
                        Return Noise_Default.ToString
                    Case "MaxPeakPower"
                        Return MaxPeakPower_Default.ToString
                    Case "ContiguousBW"
                        Return ContiguousBW_Default.ToString
                    Case "SANumber"
                        Return SANumber_Default.ToString
                    Case "ServiceClasses"
                        Return New typClassListConverter().ConvertToString(ServiceClasses_Default)
                    Case "Findings"
                        Return New typFindingsListConverter().ConvertToString(Findings_Default)
                End Select
            End If

            Return ""
        End Function
        ''' <summary>
        ''' Example: if Noise was entered as an expression that MathsParse evaluated to 300,
        ''' selecting the Noise row shows the expression for editing, while selecting any other row
        ''' shows "300". Passing Nothing shows the evaluated values for all three fields.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            'Update the selected value by formalising the value for a particular value
            If Not IsNothing(obj) AndAlso obj.PropertyDescriptor.Name = "Noise" AndAlso Noise_Maths <> "" Then
                'Show maths expression
                Noise = Noise_Maths
            Else
                'Show integer value
                Noise = Noise_Value.ToString
            End If
            ' Same rule for Max Peak Power: the expression appears only while its own row is
            ' selected.
            If Not IsNothing(obj) AndAlso obj.PropertyDescriptor.Name = "MaxPeakPower" AndAlso MaxPeakPower_Maths <> "" Then
                'Show maths expression
                MaxPeakPower = MaxPeakPower_Maths
            Else
                'Show numeric value
                MaxPeakPower = MaxPeakPower_Value.ToString
            End If
            ' Same rule for Contiguous Bandwidth.
            If Not IsNothing(obj) AndAlso obj.PropertyDescriptor.Name = "ContiguousBW" AndAlso ContiguousBW_Maths <> "" Then
                'Show maths expression
                ContiguousBW = ContiguousBW_Maths
            Else
                'Show integer value
                ContiguousBW = ContiguousBW_Value.ToString
            End If
        End Sub
#End Region

        ''' <summary>
        ''' The group ID is the text shown wherever this object is displayed as a string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _GroupID
        End Function
    End Class
End Class
End Namespace
