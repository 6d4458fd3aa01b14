' Wraps a cEmissionData record for editing. The constructor copies each field through its Set
' routine. That routine stores the field's display text, its parsed nullable Single value and the
' same value as a default. Edited text for a numeric field is turned into a value by its
' ValidateUpdate routine, which accepts a blank, a plain number or a maths expression and keeps
' the expression text alongside the result. ToEmissionData reads every field back through its Get
' routine into a new cEmissionData and records that object in cData. Each numeric field keeps its
' display string, _Value, _Maths and _Default in step only through these routines, so edits should
' go through them rather than the public fields.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Namespace Coordination
Partial Public Class Data

    <Serializable()> _
    Partial Public Class gEmissionData
        Implements gUpdateView
        Implements System.Runtime.Serialization.ISerializable
        Implements System.ICloneable

        ''' <summary>
        ''' Holds the cEmissionData most recently built by ToEmissionData, and stays Nothing until
        ''' that is first called. NonSerialized keeps it out of binary serialization.
        ''' </summary>
        <NonSerialized()> Public cData As Object

#Region "Name"
        ''' <summary>
        ''' Backing text for Name. Unlike the numeric fields below, Name has no separate parsed
        ''' value, so this string is both what is shown and what is exported.
        ''' </summary>
        Private _Name As String
        <DisplayName("Name"), [ReadOnly](False), Browsable(True), Description("Name of the emission.")> _
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property
        ''' <summary>
        ''' Returns True when the current name equals the name captured by SetName, and False once
        ''' it has been changed.
        ''' </summary>
        Private Function ShouldSerializeName() As Boolean
            If Name = Name_Default Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Restores the name captured at load time. For an object made with the parameterless
        ''' constructor, that default was never set, so the name becomes Nothing.
        ''' </summary>
        Private Sub ResetName()
            Name = Name_Default
        End Sub
        ''' <summary>
        ''' Accepts any value for the name, including Nothing or an empty string. Unlike the numeric
        ''' validators, it stores nothing and raises no message.
        ''' </summary>
        Private Function ValidateUpdateName(ByVal objValue As Object) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Sets both the live name and its default, so a freshly loaded object compares equal to
        ''' its default until edited.
        ''' </summary>
        Private Sub SetName(ByVal objValue As String)
            Name = objValue
            Name_Default = objValue
        End Sub
        ''' <summary>
        ''' Read by ToEmissionData to fill cEmissionData.Name.
        ''' </summary>
        Private Function GetName() As String
            Return Name
        End Function
        ''' <summary>
        ''' Public flag, True by default. Nothing in this class reads it.
        ''' </summary>
        Public showName As Boolean = True
        Private Name_Default As String
#End Region

#Region "Max Power"
        ''' <summary>
        ''' Text shown for Max Power. It can hold a number, a maths expression or an empty string,
        ''' and MaxPower_Value holds its parsed result.
        ''' </summary>
        Private _MaxPower As String
        <DisplayName("Max Power*"), [ReadOnly](False), Browsable(True), Description("Maximum Power (dBW).")> _
        Public Property MaxPower() As String
            Get
                Return _MaxPower
            End Get
            Set(ByVal value As String)
                _MaxPower = value
            End Set
        End Property
        ''' <summary>
        ''' Compares the parsed value, not the text, with the loaded default. Nullable.Equals treats
        ''' two empty values as equal, so a field loaded empty and left empty returns True. Retyping
        ''' "-10" as "-10.0" parses to the same Single, so it also still returns True.
        ''' </summary>
        Private Function ShouldSerializeMaxPower() As Boolean
            If MaxPower_Value.Equals(MaxPower_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Puts the text, expression and value back to the loaded default together. If the default
        ''' has no value, the text becomes an empty string and the value Nothing.
        ''' </summary>
        Private Sub ResetMaxPower()
            MaxPower = MaxPower_Default.ToString
            MaxPower_Maths = ""
            MaxPower_Value = MaxPower_Default
        End Sub
        ''' <summary>
        ''' Parses edited input into MaxPower_Value and MaxPower_Maths but never writes the MaxPower
        ''' display string. There are three outcomes: blank clears the value, a plain number is
        ''' stored directly, and a maths expression is evaluated. A False return means nothing was
        ''' changed.
        ''' </summary>
        Private Function ValidateUpdateMaxPower(ByVal objValue As Object) As Boolean
            ' Nothing and an empty string are accepted as "no value". Both the expression text and
            ' the value are cleared, and True is returned.
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                MaxPower_Maths = ""
                MaxPower_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                ' Single.TryParse uses the current culture. For example, "-10.5" gives -10.5 with
                ' the expression text cleared, while "abc" fails and falls to the message below.
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    MaxPower_Maths = ""
                    MaxPower_Value = lngValue
                Else
                    ' On failure the message is shown and False is returned before any field is
                    ' assigned, so the previous value and expression text are kept.
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMaxPower.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Max Power must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                ' MathsParse returns a nullable Double, and Nothing signals the expression could
                ' not be evaluated.
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    MaxPower_Maths = objValue.ToString
                    ' The expression text is kept so it can be shown again. The Double result is
                    ' narrowed to Single, so 3.14159265358979 is stored as about 3.141593.
                    MaxPower_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMaxPower.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Max Power.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Used when loading from cEmissionData. It sets the display text, the default and the
        ''' value to the same number and clears any expression. A Nothing argument gives an empty
        ''' display string, because Nullable.ToString returns "" when there is no value.
        ''' </summary>
        Private Sub SetMaxPower(ByVal objValue As Nullable(Of Single))
            MaxPower = objValue.ToString
            MaxPower_Default = objValue
            MaxPower_Value = objValue
            MaxPower_Maths = ""
        End Sub
        ''' <summary>
        ''' Returns the parsed number rather than the display text, so an expression like the one
        ''' above exports its evaluated Single.
        ''' </summary>
        Private Function GetMaxPower() As Nullable(Of Single)
            Return MaxPower_Value
        End Function
        ''' <summary>
        ''' Original expression text, or an empty string when the value came from a plain number, a
        ''' load or a reset.
        ''' </summary>
        Private MaxPower_Maths As String
        ''' <summary>
        ''' Public parsed value. Writing it directly bypasses validation and leaves the display text
        ''' and expression out of step.
        ''' </summary>
        Public MaxPower_Value As Nullable(Of Single)
        ''' <summary>
        ''' Snapshot of the value from the last SetMaxPower call, used by Reset and ShouldSerialize.
        ''' </summary>
        Private MaxPower_Default As Nullable(Of Single)
        ''' <summary>
        ''' Public flag, True by default. Nothing in this class reads it.
        ''' </summary>
        Public showMaxPower As Boolean = True
#End Region

#Region "Min Power"
        ''' <summary>
        ''' Display text for Min Power, kept in step with MinPower_Value by the routines in this
        ''' region. Nothing in this class compares it with Max Power, so any pair of numbers is
        ''' accepted.
        ''' </summary>
        Private _MinPower As String
        <DisplayName("Min Power*"), [ReadOnly](False), Browsable(True), Description("Minimum Power (dBW).")> _
        Public Property MinPower() As String
            Get
                Return _MinPower
            End Get
            Set(ByVal value As String)
                _MinPower = value
            End Set
        End Property
        Private Function ShouldSerializeMinPower() As Boolean
            ' True only while the parsed minimum matches the loaded one, including the case where
            ' both have no value.
            If MinPower_Value.Equals(MinPower_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        Private Sub ResetMinPower()
            MinPower = MinPower_Default.ToString
            MinPower_Maths = ""
            MinPower_Value = MinPower_Default
        End Sub
        ''' <summary>
        ''' Follows the same blank, number and expression rules as the Max Power validator, with its
        ''' own message keys. It does not update the MinPower display string.
        ''' </summary>
        Private Function ValidateUpdateMinPower(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                MinPower_Maths = ""
                MinPower_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    MinPower_Maths = ""
                    MinPower_Value = lngValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMinPower.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Min Power must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                ' An expression that MathsParse cannot evaluate is rejected below without touching
                ' MinPower_Value.
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    MinPower_Maths = objValue.ToString
                    MinPower_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMinPower.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Min Power.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Called once from the constructor with cEmissionData.MinPower. A later call would also
        ''' move the default that Reset returns to.
        ''' </summary>
        Private Sub SetMinPower(ByVal objValue As Nullable(Of Single))
            MinPower = objValue.ToString
            MinPower_Default = objValue
            MinPower_Value = objValue
            MinPower_Maths = ""
        End Sub
        Private Function GetMinPower() As Nullable(Of Single)
            Return MinPower_Value
        End Function
        Private MinPower_Maths As String
        ''' <summary>
        ''' Exported as cEmissionData.MinPower through GetMinPower.
        ''' </summary>
        Public MinPower_Value As Nullable(Of Single)
        Private MinPower_Default As Nullable(Of Single)
        Public showMinPower As Boolean = True
#End Region

#Region "Max PSD"
        Private _MaxPSD As String
        <DisplayName("Max PSD*"), [ReadOnly](False), Browsable(True), Description("Maximum Power Density (dBW/Hz).")> _
        Public Property MaxPSD() As String
            Get
                Return _MaxPSD
            End Get
            Set(ByVal value As String)
                _MaxPSD = value
            End Set
        End Property
        ''' <summary>
        ''' Compares nullable Singles, so a value reached through an expression counts as unchanged
        ''' if it lands on exactly the same Single as the default.
        ''' </summary>
        Private Function ShouldSerializeMaxPSD() As Boolean
            If MaxPSD_Value.Equals(MaxPSD_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Rebuilds the display text from the default, so an expression typed earlier is replaced
        ''' by its numeric form.
        ''' </summary>
        Private Sub ResetMaxPSD()
            MaxPSD = MaxPSD_Default.ToString
            MaxPSD_Maths = ""
            MaxPSD_Value = MaxPSD_Default
        End Sub
        ''' <summary>
        ''' Blank input clears the maximum power density to Nothing and still returns True. A blank
        ''' field therefore exports as an empty value rather than zero.
        ''' </summary>
        Private Function ValidateUpdateMaxPSD(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                MaxPSD_Maths = ""
                MaxPSD_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    MaxPSD_Maths = ""
                    MaxPSD_Value = lngValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMaxPSD.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Max PSD must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                ' Expression input is evaluated here, and both its source text and its Single
                ' result are kept on success.
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    MaxPSD_Maths = objValue.ToString
                    MaxPSD_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMaxPSD.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Max PSD.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Loads the value from cEmissionData.MaxPSD and makes it the new default.
        ''' </summary>
        Private Sub SetMaxPSD(ByVal objValue As Nullable(Of Single))
            MaxPSD = objValue.ToString
            MaxPSD_Default = objValue
            MaxPSD_Value = objValue
            MaxPSD_Maths = ""
        End Sub
        Private Function GetMaxPSD() As Nullable(Of Single)
            Return MaxPSD_Value
        End Function
        Private MaxPSD_Maths As String
        ''' <summary>
        ''' Read by GetMaxPSD when exporting.
        ''' </summary>
        Public MaxPSD_Value As Nullable(Of Single)
        Private MaxPSD_Default As Nullable(Of Single)
        Public showMaxPSD As Boolean = True
#End Region

#Region "Min PSD"
        Private _MinPSD As String
        <DisplayName("Min PSD*"), [ReadOnly](False), Browsable(True), Description("Minimum Power Density (dBW/Hz).")> _
        Public Property MinPSD() As String
            Get
                Return _MinPSD
            End Get
            Set(ByVal value As String)
                _MinPSD = value
            End Set
        End Property
        Private Function ShouldSerializeMinPSD() As Boolean
            ' Returns True only while the parsed minimum power density equals the loaded value.
            If MinPSD_Value.Equals(MinPSD_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        Private Sub ResetMinPSD()
            MinPSD = MinPSD_Default.ToString
            MinPSD_Maths = ""
            MinPSD_Value = MinPSD_Default
        End Sub
        ''' <summary>
        ''' Uses the same three-way parse as the other numeric fields. Only the message text and
        ''' keys differ.
        ''' </summary>
        Private Function ValidateUpdateMinPSD(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                MinPSD_Maths = ""
                MinPSD_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    MinPSD_Maths = ""
                    MinPSD_Value = lngValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMinPSD.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Min PSD must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    MinPSD_Maths = objValue.ToString
                    MinPSD_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateMinPSD.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Min PSD.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Loaded from cEmissionData.MinPSD in the constructor.
        ''' </summary>
        Private Sub SetMinPSD(ByVal objValue As Nullable(Of Single))
            MinPSD = objValue.ToString
            MinPSD_Default = objValue
            MinPSD_Value = objValue
            MinPSD_Maths = ""
        End Sub
        Private Function GetMinPSD() As Nullable(Of Single)
            Return MinPSD_Value
        End Function
        Private MinPSD_Maths As String
        Public MinPSD_Value As Nullable(Of Single)
        Private MinPSD_Default As Nullable(Of Single)
        Public showMinPSD As Boolean = True
#End Region

#Region "PSD over Bandwidth"
        ''' <summary>
        ''' Display text for the density averaged over the necessary bandwidth. Nothing here
        ''' computes it from the other fields; it is stored and exported exactly as entered.
        ''' </summary>
        Private _PSDoverBW As String
        <DisplayName("PSD over BW*"), [ReadOnly](False), Browsable(True), Description("Power Density (dBW/Hz) averaged over the necessary bandwidth.")> _
        Public Property PSDoverBW() As String
            Get
                Return _PSDoverBW
            End Get
            Set(ByVal value As String)
                _PSDoverBW = value
            End Set
        End Property
        Private Function ShouldSerializePSDoverBW() As Boolean
            If PSDoverBW_Value.Equals(PSDoverBW_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        Private Sub ResetPSDoverBW()
            PSDoverBW = PSDoverBW_Default.ToString
            PSDoverBW_Maths = ""
            PSDoverBW_Value = PSDoverBW_Default
        End Sub
        ''' <summary>
        ''' Both failure messages refer to "PSD over Necessary Bandwidth" even though the property
        ''' is shown as "PSD over BW*".
        ''' </summary>
        Private Function ValidateUpdatePSDoverBW(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                PSDoverBW_Maths = ""
                PSDoverBW_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    PSDoverBW_Maths = ""
                    PSDoverBW_Value = lngValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdatePSDoverBW.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "PSD over Necessary Bandwidth must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    PSDoverBW_Maths = objValue.ToString
                    PSDoverBW_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdatePSDoverBW.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for PSD over Necessary Bandwidth.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Loaded from cEmissionData.PSDoverBW, and GetPSDoverBW writes it back under the same
        ''' name.
        ''' </summary>
        Private Sub SetPSDoverBW(ByVal objValue As Nullable(Of Single))
            PSDoverBW = objValue.ToString
            PSDoverBW_Default = objValue
            PSDoverBW_Value = objValue
            PSDoverBW_Maths = ""
        End Sub
        Private Function GetPSDoverBW() As Nullable(Of Single)
            Return PSDoverBW_Value
        End Function
        Private PSDoverBW_Maths As String
        Public PSDoverBW_Value As Nullable(Of Single)
        Private PSDoverBW_Default As Nullable(Of Single)
        Public showPSDoverBW As Boolean = True
#End Region

#Region "PSD over Narrow Bandwidth"
        ''' <summary>
        ''' Display text for the narrow-carrier density. It is parsed and exported independently of
        ''' PSDoverBW.
        ''' </summary>
        Private _PSDoverNBW As String
        <DisplayName("PSD over Narrow BW*"), [ReadOnly](False), Browsable(True), Description("Power Density (dBW/Hz) averaged over the necessary bandwidth of a narrow bandwidth carrier.")> _
        Public Property PSDoverNBW() As String
            Get
                Return _PSDoverNBW
            End Get
            Set(ByVal value As String)
                _PSDoverNBW = value
            End Set
        End Property
        Private Function ShouldSerializePSDoverNBW() As Boolean
            If PSDoverNBW_Value.Equals(PSDoverNBW_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        Private Sub ResetPSDoverNBW()
            PSDoverNBW = PSDoverNBW_Default.ToString
            PSDoverNBW_Maths = ""
            PSDoverNBW_Value = PSDoverNBW_Default
        End Sub
        ''' <summary>
        ''' Blank, numeric and expression input are handled like the other numeric fields, and a
        ''' failure leaves PSDoverNBW_Value untouched.
        ''' </summary>
        Private Function ValidateUpdatePSDoverNBW(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                PSDoverNBW_Maths = ""
                PSDoverNBW_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    PSDoverNBW_Maths = ""
                    PSDoverNBW_Value = lngValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdatePSDoverNBW.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "PSD over Narrow Bandwidth must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    PSDoverNBW_Maths = objValue.ToString
                    PSDoverNBW_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdatePSDoverNBW.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for PSD over Narrow Bandwidth.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Loaded from cEmissionData.PSDoverNBW in the constructor.
        ''' </summary>
        Private Sub SetPSDoverNBW(ByVal objValue As Nullable(Of Single))
            PSDoverNBW = objValue.ToString
            PSDoverNBW_Default = objValue
            PSDoverNBW_Value = objValue
            PSDoverNBW_Maths = ""
        End Sub
        Private Function GetPSDoverNBW() As Nullable(Of Single)
            Return PSDoverNBW_Value
        End Function
        Private PSDoverNBW_Maths As String
        Public PSDoverNBW_Value As Nullable(Of Single)
        Private PSDoverNBW_Default As Nullable(Of Single)
        Public showPSDoverNBW As Boolean = True
#End Region

#Region "CN"
        ''' <summary>
        ''' Display text for the C/N objective. A value such as 12.5 is parsed and stored as a
        ''' Single.
        ''' </summary>
        Private _CN As String
        <DisplayName("C/N*"), [ReadOnly](False), Browsable(True), Description("Objective C/N.")> _
        Public Property CN() As String
            Get
                Return _CN
            End Get
            Set(ByVal value As String)
                _CN = value
            End Set
        End Property
        Private Function ShouldSerializeCN() As Boolean
            If CN_Value.Equals(CN_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        Private Sub ResetCN()
            CN = CN_Default.ToString
            CN_Maths = ""
            CN_Value = CN_Default
        End Sub
        ''' <summary>
        ''' An empty entry clears CN_Value to Nothing rather than zero, and the routine returns
        ''' True.
        ''' </summary>
        Private Function ValidateUpdateCN(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                CN_Maths = ""
                CN_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    CN_Maths = ""
                    CN_Value = lngValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateCN.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "C/N must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    CN_Maths = objValue.ToString
                    CN_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateCN.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for C/N.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Loaded from cEmissionData.CN and recorded as the default.
        ''' </summary>
        Private Sub SetCN(ByVal objValue As Nullable(Of Single))
            CN = objValue.ToString
            CN_Default = objValue
            CN_Value = objValue
            CN_Maths = ""
        End Sub
        Private Function GetCN() As Nullable(Of Single)
            Return CN_Value
        End Function
        Private CN_Maths As String
        Public CN_Value As Nullable(Of Single)
        Private CN_Default As Nullable(Of Single)
        Public showCN As Boolean = True
#End Region

#Region "Necessary Bandwidth"
        ''' <summary>
        ''' Display text for the necessary bandwidth. On the cEmissionData side it maps to the
        ''' member NecessaryBandwidth rather than a member with the same name.
        ''' </summary>
        Private _NecessaryBW As String
        <DisplayName("Necessary Bandwidth*"), [ReadOnly](False), Browsable(True), Description("Necessary Bandwidth (allocated bandwidth of carrier).")> _
        Public Property NecessaryBW() As String
            Get
                Return _NecessaryBW
            End Get
            Set(ByVal value As String)
                _NecessaryBW = value
            End Set
        End Property
        Private Function ShouldSerializeNecessaryBW() As Boolean
            If NecessaryBW_Value.Equals(NecessaryBW_Default) Then
                Return True
            Else
                Return False
            End If
        End Function
        Private Sub ResetNecessaryBW()
            NecessaryBW = NecessaryBW_Default.ToString
            NecessaryBW_Maths = ""
            NecessaryBW_Value = NecessaryBW_Default
        End Sub
        ''' <summary>
        ''' Follows the same parse rules as the other numeric fields. No range check is made, so
        ''' zero or a negative bandwidth is accepted as typed.
        ''' </summary>
        Private Function ValidateUpdateNecessaryBW(ByVal objValue As Object) As Boolean
            If (objValue Is Nothing) OrElse (objValue.ToString = "") Then
                NecessaryBW_Maths = ""
                NecessaryBW_Value = Nothing
            ElseIf Not (CommonRoutines.IsMathsExpression(objValue.ToString) = True) Then
                Dim lngValue As Single
                If Single.TryParse(objValue.ToString, lngValue) = True Then
                    NecessaryBW_Maths = ""
                    NecessaryBW_Value = lngValue
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateNecessaryBW.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Necessary Bandwidth must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            Else
                Dim newValue As Nullable(Of Double) = CommonRoutines.MathsParse(objValue.ToString)
                If Not (newValue Is Nothing) Then
                    NecessaryBW_Maths = objValue.ToString
                    NecessaryBW_Value = CType(newValue, Single)
                Else
                    Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateNecessaryBW.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Necessary Bandwidth.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Fed from cEmissionData.NecessaryBandwidth by the constructor.
        ''' </summary>
        Private Sub SetNecessaryBW(ByVal objValue As Nullable(Of Single))
            NecessaryBW = objValue.ToString
            NecessaryBW_Default = objValue
            NecessaryBW_Value = objValue
            NecessaryBW_Maths = ""
        End Sub
        ''' <summary>
        ''' Its result is written to cEmissionData.NecessaryBandwidth in ToEmissionData.
        ''' </summary>
        Private Function GetNecessaryBW() As Nullable(Of Single)
            Return NecessaryBW_Value
        End Function
        Private NecessaryBW_Maths As String
        Public NecessaryBW_Value As Nullable(Of Single)
        Private NecessaryBW_Default As Nullable(Of Single)
        Public showNecessaryBW As Boolean = True
#End Region

#Region "Emission Type"
        ''' <summary>
        ''' Stores the carrier type directly as the enum. Unlike the numeric fields, it has no
        ''' display string, parsed value or expression.
        ''' </summary>
        Private _EmissionType As FilingData.EmissionData.typCarrier
        <DisplayName("Emission Type"), [ReadOnly](False), Browsable(True), Description("Type of emission.")> _
        Public Property EmissionType() As FilingData.EmissionData.typCarrier
            Get
                Return _EmissionType
            End Get
            Set(ByVal value As FilingData.EmissionData.typCarrier)
                _EmissionType = value
            End Set
        End Property
        ''' <summary>
        ''' Enum equality against the value captured by SetEmissionType.
        ''' </summary>
        Private Function ShouldSerializeEmissionType() As Boolean
            If EmissionType = EmissionType_Default Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns to the loaded type. For an object never loaded, this is the enum's zero value.
        ''' </summary>
        Private Sub ResetEmissionType()
            EmissionType = EmissionType_Default
        End Sub
        ''' <summary>
        ''' Only checks that the incoming object is of the typCarrier type. It does not store the
        ''' value, so the caller must assign EmissionType after a True result.
        ''' </summary>
        Private Function ValidateUpdateEmissionType(ByVal objValue As Object) As Boolean
            If TypeOf (objValue) Is FilingData.EmissionData.typCarrier Then
                Return True
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdateEmissionType.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Emission Type is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function
        ''' <summary>
        ''' Sets both the live and the default carrier type from cEmissionData.EmissionType.
        ''' </summary>
        Private Sub SetEmissionType(ByVal objValue As FilingData.EmissionData.typCarrier)
            EmissionType = objValue
            EmissionType_Default = objValue
        End Sub
        Private Function GetEmissionType() As FilingData.EmissionData.typCarrier
            Return EmissionType
        End Function
        Public showEmissionType As Boolean = True
        Private EmissionType_Default As FilingData.EmissionData.typCarrier
#End Region

        ''' <summary>
        ''' Returns True for every gDataType, because the argument is not examined.
        ''' </summary>
        Public Shared Function IsVisible(typData As gDataType) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Leaves every field at its declared initial value. Text, values and defaults are Nothing
        ''' and the show flags are True until the fields are assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' A Nothing argument produces the same empty object as the parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal _data As cEmissionData)
            MyBase.New()
            If (_data Is Nothing) = False Then
                ' Each Set call copies one cEmissionData member and also records it as that
                ' field's default. This is what makes ShouldSerialize return True and Reset
                ' restore the loaded data afterwards.
                With _data
                    SetName(.Name)
                    SetMaxPower(.MaxPower)
                    SetMinPower(.MinPower)
                    SetMaxPSD(.MaxPSD)
                    SetMinPSD(.MinPSD)
                    SetPSDoverBW(.PSDoverBW)
                    SetPSDoverNBW(.PSDoverNBW)
                    SetCN(.CN)
                    SetNecessaryBW(.NecessaryBandwidth)
                    SetEmissionType(.EmissionType)
                End With
            End If
        End Sub

        ''' <summary>
        ''' Builds a new cEmissionData from the current parsed values instead of the display
        ''' strings. For example, an edited Max Power of "-10.5" is exported as the Single -10.5.
        ''' The result is also kept in cData.
        ''' </summary>
        Public Function ToEmissionData() As cEmissionData
            Dim obj As cEmissionData = New cEmissionData

            With obj
                .Name = GetName()
                .MaxPower = GetMaxPower()
                .MinPower = GetMinPower()
                .MaxPSD = GetMaxPSD()
                .MinPSD = GetMinPSD()
                .PSDoverBW = GetPSDoverBW()
                .PSDoverNBW = GetPSDoverNBW()
                .CN = GetCN()
                .NecessaryBandwidth = GetNecessaryBW()
                .EmissionType = GetEmissionType()
            End With

            ' Keeps a reference to the object just returned. Later edits to this wrapper do not
            ' change it until ToEmissionData is called again.
            cData = obj
            Return obj

        End Function

    End Class

End Class
End Namespace
