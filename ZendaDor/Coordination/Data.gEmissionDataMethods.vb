' Holds one emission's parameters for a property grid and keeps the grid, a tree node, reports and
' saved files in step with them. Each numeric parameter has five parts: a display string, a
' nullable Single `_Value`, a `_Maths` string, a `_Default` and a `show` flag. Grid edits go
' through ValidateUpdate, which accepts or reverts them and then refreshes which properties are
' browsable. UpdateSelected picks the display text for each parameter, and UpdateLockedPowerPSD
' keeps power and PSD a fixed distance apart. Cloning and serialization carry the stored parts,
' but serialization does not carry the show flags.
Imports ZendaDor.FilingData
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Coordination
Partial Public Class Data
    Partial Public Class gEmissionData
        Implements gUpdateView, ISerializable, ICloneable

#Region "Parameters"

#Region "Power"

#End Region

#Region "PSD"

#End Region

#End Region

#Region "Functions"
        ''' <summary>
        ''' Chooses a validator from the changed property's name and returns its verdict. On
        ''' acceptance the browsable state is refreshed. On rejection the old value is written back
        ''' through the property descriptor, so the grid shows the previous value again.
        ''' </summary>
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            Dim objValue As Object = obj.ChangedItem.Value
            Dim blnAccepted As Boolean = False

            Select Case obj.ChangedItem.PropertyDescriptor.Name
                Case "Name" : blnAccepted = ValidateUpdateName(objValue)
                Case "MaxPower" : blnAccepted = ValidateUpdateMaxPower(objValue)
                Case "MinPower" : blnAccepted = ValidateUpdateMinPower(objValue)
                Case "MaxPSD" : blnAccepted = ValidateUpdateMaxPSD(objValue)
                Case "PSDoverBW" : blnAccepted = ValidateUpdatePSDoverBW(objValue)
                Case "PSDoverNBW" : blnAccepted = ValidateUpdatePSDoverNBW(objValue)
                Case "MinPSD" : blnAccepted = ValidateUpdateMinPSD(objValue)
                Case "CN" : blnAccepted = ValidateUpdateCN(objValue)
                Case "NecessaryBW" : blnAccepted = ValidateUpdateNecessaryBW(objValue)
                Case "EmissionType" : blnAccepted = ValidateUpdateEmissionType(objValue)
                Case Else
                    ' The dialog offers Cancel and Contact Support. A support request naming the
                    ' offending property is built only when the second button is chosen.
                    If Main.MessageBox(Nothing, "Coordination.Data.gEmissionData.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim Subject As String = "ZendaDor Support Request"
                        Dim Body As String = "Error Message: Coordination.Data.gEmissionData.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Main.ContactSupport(Subject, Body)
                    End If
                    ' Unknown property names are rejected whichever button the user picked, so the
                    ' old value is restored below.
                    blnAccepted = False
            End Select

            If blnAccepted Then
                UpdateView()
            Else
                ' SetValue runs the property's setter again with the pre-edit value, so any side
                ' effects of that setter also happen on a revert.
                obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
            End If
            Return blnAccepted
        End Function
        ''' <summary>
        ''' Refreshes the display strings after the grid selection changes. The selected parameter
        ''' shows its `_Maths` text when that text is non-empty; every other parameter shows its
        ''' numeric value as text. For example, with MaxPower selected and MaxPower_Maths non-empty,
        ''' MaxPower shows that text; after the selection moves to MinPower, MaxPower goes back to
        ''' MaxPower_Value.ToString. A Nothing value displays as an empty string.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            ' Grid items without a descriptor are treated as no selection. All parameters then
            ' show values, and the `.Name` reads below never meet a null descriptor.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor Is Nothing Then obj = Nothing
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "MaxPower" AndAlso MaxPower_Maths <> "" Then
                MaxPower = MaxPower_Maths
            Else : MaxPower = MaxPower_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "MinPower" AndAlso MinPower_Maths <> "" Then
                MinPower = MinPower_Maths
            Else : MinPower = MinPower_Value.ToString
            End If

            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "MaxPSD" AndAlso MaxPSD_Maths <> "" Then
                MaxPSD = MaxPSD_Maths
            Else : MaxPSD = MaxPSD_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "MinPSD" AndAlso MinPSD_Maths <> "" Then
                MinPSD = MinPSD_Maths
            Else : MinPSD = MinPSD_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "PSDoverBW" AndAlso PSDoverBW_Maths <> "" Then
                PSDoverBW = PSDoverBW_Maths
            Else : PSDoverBW = PSDoverBW_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "PSDoverNBW" AndAlso PSDoverNBW_Maths <> "" Then
                PSDoverNBW = PSDoverNBW_Maths
            Else : PSDoverNBW = PSDoverNBW_Value.ToString
            End If

            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "CN" AndAlso CN_Maths <> "" Then
                CN = CN_Maths
            Else : CN = CN_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "NecessaryBW" AndAlso NecessaryBW_Maths <> "" Then
                NecessaryBW = NecessaryBW_Maths
            Else : NecessaryBW = NecessaryBW_Value.ToString
            End If
        End Sub
        ''' <summary>
        ''' Returns the default of the given grid item as text for a reset. Numeric defaults use
        ''' ToString, so a Nothing default gives an empty string.
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Select Case obj.PropertyDescriptor.Name
                    Case "Name" : Return Name_Default
                    Case "MaxPower" : Return MaxPower_Default.ToString
                    Case "MinPower" : Return MinPower_Default.ToString
                    Case "MaxPSD" : Return MaxPSD_Default.ToString
                    Case "PSDoverBW" : Return PSDoverBW_Default.ToString
                    Case "PSDoverNBW" : Return PSDoverNBW_Default.ToString
                    Case "MinPSD" : Return MinPSD_Default.ToString
                    Case "CN" : Return CN_Default.ToString
                    Case "NecessaryBW" : Return NecessaryBW_Default.ToString
                    ' EmissionType goes through its TypeConverter, so the reset text matches the
                    ' text the grid displays for that type.
                    Case "EmissionType" : Return TypeDescriptor.GetConverter(EmissionType_Default).ConvertToString(EmissionType_Default)
                End Select
            End If
            ' A null item, an item with no descriptor, or an unlisted property name all give an
            ' empty string.
            Return ""
        End Function
        ''' <summary>
        ''' Supplies the text shown on tree nodes by ToNode and UpdateNode.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _Name
        End Function
        ''' <summary>
        ''' Only ever clears show flags and never sets them back to True. A flag hidden by an
        ''' earlier call stays hidden, and the default All matches no case, so it just refreshes the
        ''' view. For example, Appendix8 leaves only Name, MaxPSD and MinPSD visible, while
        ''' Appendix30B_Annex4 leaves Name, PSDoverBW and PSDoverNBW.
        ''' </summary>
        Public Sub HideFieldsByType(Optional typData As gDataType = gDataType.All)
            Select Case typData
                Case gDataType.PFDDownlink_Victim, gDataType.PFDDownlink_Interferer
                    showCN = False
                    showPSDoverBW = False
                    showPSDoverNBW = False
                Case gDataType.Appendix8_Victim, gDataType.Appendix8_Interferer
                    showMaxPower = False
                    showMinPower = False
                    showPSDoverBW = False
                    showPSDoverNBW = False
                    showCN = False
                    showNecessaryBW = False
                    showEmissionType = False
                Case gDataType.Appendix30B_Annex4_Victim, gDataType.Appendix30B_Annex4_Interferer
                    showMaxPower = False
                    showMinPower = False
                    showMaxPSD = False
                    showMinPSD = False
                    showCN = False
                    showNecessaryBW = False
                    showEmissionType = False
                Case gDataType.CoverI_Victim, gDataType.CoverI_Interferer
                    showPSDoverBW = False
                    showPSDoverNBW = False
            End Select
            ' The flags only change the grid once UpdateView pushes them into the browsable state.
            UpdateView()
        End Sub
        ''' <summary>
        ''' Maps a property name to its display label. Any name not listed falls back to the generic
        ''' "Emission".
        ''' </summary>
        Public Function PropertyName(strProperty As String) As String
            Select Case strProperty
                Case "Name" : Return "Emission Name"
                Case "MaxPower" : Return "Emission Max Power"
                Case "MinPower" : Return "Emission Min Power"
                Case "MaxPSD" : Return "Emission Max PSD"
                Case "PSDoverBW" : Return "PSD over Necessary Bandwidth"
                Case "PSDoverNBW" : Return "PSD over Necessary Bandwidth of Narrowband Carrier"
                Case "MinPSD" : Return "Emission Min PSD"
                Case "CN" : Return "Emission Objective C/N"
                Case "NecessaryBW" : Return "Emission Necessary Bandwidth"
                Case "EmissionType" : Return "Emission Type"
                Case Else : Return "Emission"
            End Select
        End Function
        ''' <summary>
        ''' Builds report placeholders keyed by prefix plus a fixed upper-case tag, for example
        ''' "TX_" gives "TX_MAXPOWER". Hidden fields are left out entirely rather than added as
        ''' empty. The values are the current display strings, which may be `_Maths` text if
        ''' UpdateSelected last chose it for that field.
        ''' </summary>
        Public Function ReportVariables(Optional preFix As String = "") As Generic.Dictionary(Of String, String)
            ReportVariables = New Generic.Dictionary(Of String, String)
            If showName Then ReportVariables.Add(preFix & "EMISSIONNAME", Name)
            If showMaxPower Then ReportVariables.Add(preFix & "MAXPOWER", MaxPower)
            If showMinPower Then ReportVariables.Add(preFix & "MINPOWER", MinPower)
            If showMaxPSD Then ReportVariables.Add(preFix & "MAXPSD", MaxPSD)
            If showPSDoverBW Then ReportVariables.Add(preFix & "PSDBW", PSDoverBW)
            If showPSDoverNBW Then ReportVariables.Add(preFix & "PSDNBW", PSDoverNBW)
            If showMinPSD Then ReportVariables.Add(preFix & "MINPSD", MinPSD)
            If showCN Then ReportVariables.Add(preFix & "CN", CN)
            If showNecessaryBW Then ReportVariables.Add(preFix & "NECESSARYBW", NecessaryBW)
            If showEmissionType Then ReportVariables.Add(preFix & "EMISSIONTYPE", TypeDescriptor.GetConverter(EmissionType).ConvertToString(EmissionType))
        End Function
#End Region

#Region "Cloning"
        ''' <summary>
        ''' Copies every stored part of each parameter, including show flags and defaults. In each
        ''' group the display string is set before `_Maths` and `_Value`, so the copy ends up with
        ''' the source's `_Maths` and `_Value` whatever the display setter does.
        ''' </summary>
        Public Function Clone() As gEmissionData
            Return New gEmissionData With {
                .Name = Name,
                .Name_Default = Name_Default,
                .showName = showName,
                .MaxPower = MaxPower,
                .MaxPower_Default = MaxPower_Default,
                .MaxPower_Maths = MaxPower_Maths,
                .MaxPower_Value = MaxPower_Value,
                .showMaxPower = showMaxPower,
                .MinPower = MinPower,
                .MinPower_Default = MinPower_Default,
                .MinPower_Maths = MinPower_Maths,
                .MinPower_Value = MinPower_Value,
                .showMinPower = showMinPower,
                .MaxPSD = MaxPSD,
                .MaxPSD_Default = MaxPSD_Default,
                .MaxPSD_Maths = MaxPSD_Maths,
                .MaxPSD_Value = MaxPSD_Value,
                .showMaxPSD = showMaxPSD,
                .MinPSD = MinPSD,
                .MinPSD_Default = MinPSD_Default,
                .MinPSD_Maths = MinPSD_Maths,
                .MinPSD_Value = MinPSD_Value,
                .showMinPSD = showMinPSD,
                .PSDoverBW = PSDoverBW,
                .PSDoverBW_Default = PSDoverBW_Default,
                .PSDoverBW_Maths = PSDoverBW_Maths,
                .PSDoverBW_Value = PSDoverBW_Value,
                .showPSDoverBW = showPSDoverBW,
                .PSDoverNBW = PSDoverNBW,
                .PSDoverNBW_Default = PSDoverNBW_Default,
                .PSDoverNBW_Maths = PSDoverNBW_Maths,
                .PSDoverNBW_Value = PSDoverNBW_Value,
                .showPSDoverNBW = showPSDoverNBW,
                .CN = CN,
                .CN_Default = CN_Default,
                .CN_Maths = CN_Maths,
                .CN_Value = CN_Value,
                .showCN = showCN,
                .NecessaryBW = NecessaryBW,
                .NecessaryBW_Default = NecessaryBW_Default,
                .NecessaryBW_Maths = NecessaryBW_Maths,
                .NecessaryBW_Value = NecessaryBW_Value,
                .showNecessaryBW = showNecessaryBW,
                .EmissionType = EmissionType,
                .EmissionType_Default = EmissionType_Default,
                .showEmissionType = showEmissionType
            }
        End Function
        ''' <summary>
        ''' Satisfies ICloneable by returning the typed clone as Object.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Clone()
        End Function
#End Region

#Region "Tree Handling"
        ''' <summary>
        ''' Tag holds this object so that a selected node leads back to its emission; both image
        ''' keys use the same icon.
        ''' </summary>
        Public Function ToNode() As TreeNode
            ToNode = New TreeNode(ToString) With {
                .Tag = Me,
                .ImageKey = "EMISSION",
                .SelectedImageKey = "EMISSION"
            }
        End Function
        ''' <summary>
        ''' Re-applies the current name, for example after a rename, and re-binds Tag to this
        ''' instance.
        ''' </summary>
        Public Sub UpdateNode(node As TreeNode)
            node.Text = ToString()
            node.Tag = Me
        End Sub
#End Region

#Region "Locked Values"
        ''' <summary>
        ''' Keeps the power–PSD difference that prevEmiss (the state before the edit) had. Delta is
        ''' previous power minus previous PSD. A power edit sets PSD to the new power minus delta; a
        ''' PSD edit sets power to the new PSD plus delta. For example, previous MaxPower 10 and
        ''' MaxPSD -20 give delta 30: MaxPower 13 then sets MaxPSD to -17, and MaxPSD -25 sets
        ''' MaxPower to 5. Any Nothing input skips the update, and other item names do nothing.
        ''' </summary>
        Public Sub UpdateLockedPowerPSD(prevEmiss As gEmissionData, strItem As String)
            Dim dble_Delta As Double
            ' In the PSD cases sng_Max_P and sng_Min_P hold the newly edited PSD value, not a
            ' power.
            Dim sng_Max_P_PSD, sng_Max_P, sng_Max_PSD As Single?
            Dim sng_Min_P_PSD, sng_Min_P, sng_Min_PSD As Single?

            Select Case strItem
                Case "MaxPower"
                    sng_Max_P_PSD = prevEmiss.MaxPower_Value
                    sng_Max_PSD = prevEmiss.MaxPSD_Value
                    sng_Max_P = MaxPower_Value
                    If sng_Max_P_PSD IsNot Nothing AndAlso sng_Max_PSD IsNot Nothing Then
                        ' Both operands were checked for Nothing first, so the nullable difference
                        ' always has a value to widen into Double.
                        dble_Delta = (sng_Max_P_PSD - sng_Max_PSD)
                        If sng_Max_P IsNot Nothing Then
                            ' Rounding to one decimal keeps Single-to-Double conversion noise out
                            ' of the displayed partner value.
                            ForceUpdate("MaxPSD", Math.Round(sng_Max_P.Value - dble_Delta, 1))
                        End If
                    End If
                Case "MinPower"
                    sng_Min_P_PSD = prevEmiss.MinPower_Value
                    sng_Min_PSD = prevEmiss.MinPSD_Value
                    sng_Min_P = MinPower_Value
                    If sng_Min_P_PSD IsNot Nothing AndAlso sng_Min_PSD IsNot Nothing Then
                        dble_Delta = (sng_Min_P_PSD - sng_Min_PSD)
                        If sng_Min_P IsNot Nothing Then
                            ' The same rule as the MaxPower case, applied to the minimum pair.
                            ForceUpdate("MinPSD", Math.Round(sng_Min_P.Value - dble_Delta, 1))
                        End If
                    End If
                Case "MaxPSD"
                    sng_Max_P_PSD = prevEmiss.MaxPower_Value
                    sng_Max_PSD = prevEmiss.MaxPSD_Value
                    sng_Max_P = MaxPSD_Value
                    If sng_Max_P_PSD IsNot Nothing AndAlso sng_Max_PSD IsNot Nothing Then
                        dble_Delta = (sng_Max_P_PSD - sng_Max_PSD)
                        If sng_Max_P IsNot Nothing Then
                            ' Adding delta inverts the rule used in the power cases, so the
                            ' power–PSD gap stays the same.
                            ForceUpdate("MaxPower", Math.Round(sng_Max_P.Value + dble_Delta, 1))
                        End If
                    End If
                Case "MinPSD"
                    sng_Min_P_PSD = prevEmiss.MinPower_Value
                    sng_Min_PSD = prevEmiss.MinPSD_Value
                    sng_Min_P = MinPSD_Value
                    If sng_Min_P_PSD IsNot Nothing AndAlso sng_Min_PSD IsNot Nothing Then
                        dble_Delta = (sng_Min_P_PSD - sng_Min_PSD)
                        If sng_Min_P IsNot Nothing Then
                            ' Minimum power is recomputed from the edited MinPSD in the same way.
                            ForceUpdate("MinPower", Math.Round(sng_Min_P.Value + dble_Delta, 1))
                        End If
                    End If
            End Select
        End Sub
#End Region

#Region "Update View"
        ''' <summary>
        ''' Pushes each show flag into the grid's browsable state. It must run after any flag
        ''' changes, which is why ValidateUpdate and HideFieldsByType call it.
        ''' </summary>
        Private Sub UpdateView() Implements gUpdateView.UpdateView
            CommonRoutines.PropertyBrowsable(Me, "Name", showName)
            CommonRoutines.PropertyBrowsable(Me, "MaxPower", showMaxPower)
            CommonRoutines.PropertyBrowsable(Me, "MinPower", showMinPower)
            CommonRoutines.PropertyBrowsable(Me, "MaxPSD", showMaxPSD)
            CommonRoutines.PropertyBrowsable(Me, "PSDoverBW", showPSDoverBW)
            CommonRoutines.PropertyBrowsable(Me, "PSDoverNBW", showPSDoverNBW)
            CommonRoutines.PropertyBrowsable(Me, "MinPSD", showMinPSD)
            CommonRoutines.PropertyBrowsable(Me, "CN", showCN)
            CommonRoutines.PropertyBrowsable(Me, "NecessaryBW", showNecessaryBW)
            CommonRoutines.PropertyBrowsable(Me, "EmissionType", showEmissionType)
        End Sub
#End Region

#Region "Force Update"
        ''' <summary>
        ''' Writes a derived value into all three parts of a power or PSD field. Other field names
        ''' are ignored. The display text comes from Single.ToString, so the decimal separator
        ''' follows the current culture.
        ''' </summary>
        Private Sub ForceUpdate(strField As String, sngValue As Single)
            Select Case strField
                Case "MaxPower"
                    MaxPower = sngValue.ToString
                    MaxPower_Value = sngValue
                    ' Clearing `_Maths` stops UpdateSelected from later showing text that no
                    ' longer matches the forced value.
                    MaxPower_Maths = ""
                Case "MinPower"
                    MinPower = sngValue.ToString
                    MinPower_Value = sngValue
                    MinPower_Maths = ""
                Case "MaxPSD"
                    MaxPSD = sngValue.ToString
                    MaxPSD_Value = sngValue
                    MaxPSD_Maths = ""
                Case "MinPSD"
                    MinPSD = sngValue.ToString
                    MinPSD_Value = sngValue
                    MinPSD_Maths = ""
            End Select
        End Sub
#End Region

#Region "ISerializable Support"
        ''' <summary>
        ''' Restores the fields from short keys: "n" is the value, "nd" the default and "nm" the
        ''' `_Maths` text. Each display string is rebuilt from the value, so `_Maths` text appears
        ''' only after UpdateSelected picks it. The show flags are not read from the stream.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            Name = info.GetValue("1", GetType(String))
            Name_Default = info.GetValue("1d", GetType(String))

            MaxPower_Value = info.GetValue("2", GetType(Single?))
            MaxPower_Default = info.GetValue("2d", GetType(Single?))
            MaxPower_Maths = info.GetValue("2m", GetType(String))
            ' A missing value becomes an empty display string, because ToString on a Nullable with
            ' no value returns "".
            MaxPower = MaxPower_Value.ToString

            MinPower_Value = info.GetValue("3", GetType(Single?))
            MinPower_Default = info.GetValue("3d", GetType(Single?))
            MinPower_Maths = info.GetValue("3m", GetType(String))
            MinPower = MinPower_Value.ToString

            MaxPSD_Value = info.GetValue("4", GetType(Single?))
            MaxPSD_Default = info.GetValue("4d", GetType(Single?))
            MaxPSD_Maths = info.GetValue("4m", GetType(String))
            MaxPSD = MaxPSD_Value.ToString

            MinPSD_Value = info.GetValue("5", GetType(Single?))
            MinPSD_Default = info.GetValue("5d", GetType(Single?))
            MinPSD_Maths = info.GetValue("5m", GetType(String))
            MinPSD = MinPSD_Value.ToString

            PSDoverBW_Value = info.GetValue("6", GetType(Single?))
            PSDoverBW_Default = info.GetValue("6d", GetType(Single?))
            PSDoverBW_Maths = info.GetValue("6m", GetType(String))
            PSDoverBW = PSDoverBW_Value.ToString

            PSDoverNBW_Value = info.GetValue("7", GetType(Single?))
            PSDoverNBW_Default = info.GetValue("7d", GetType(Single?))
            PSDoverNBW_Maths = info.GetValue("7m", GetType(String))
            PSDoverNBW = PSDoverNBW_Value.ToString

            CN_Value = info.GetValue("8", GetType(Single?))
            CN_Default = info.GetValue("8d", GetType(Single?))
            CN_Maths = info.GetValue("8m", GetType(String))
            CN = CN_Value.ToString

            NecessaryBW_Value = info.GetValue("9", GetType(Single?))
            NecessaryBW_Default = info.GetValue("9d", GetType(Single?))
            NecessaryBW_Maths = info.GetValue("9m", GetType(String))
            NecessaryBW = NecessaryBW_Value.ToString

            ' EmissionType was written as a Byte, and every key here must match GetObjectData
            ' exactly, because GetValue throws SerializationException for a key that is not
            ' present.
            EmissionType = info.GetValue("10", GetType(Byte))
            EmissionType_Default = info.GetValue("10d", GetType(Byte))
        End Sub
        ''' <summary>
        ''' Writes only each parameter's value, default and `_Maths` text; display strings and show
        ''' flags are not written. A new field needs matching keys here and in the constructor, and
        ''' older streams without that key would then fail to load.
        ''' </summary>
        Public Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("1", Name)
            info.AddValue("1d", Name_Default)

            info.AddValue("2", MaxPower_Value)
            info.AddValue("2d", MaxPower_Default)
            info.AddValue("2m", MaxPower_Maths)

            info.AddValue("3", MinPower_Value)
            info.AddValue("3d", MinPower_Default)
            info.AddValue("3m", MinPower_Maths)

            info.AddValue("4", MaxPSD_Value)
            info.AddValue("4d", MaxPSD_Default)
            info.AddValue("4m", MaxPSD_Maths)

            info.AddValue("5", MinPSD_Value)
            info.AddValue("5d", MinPSD_Default)
            info.AddValue("5m", MinPSD_Maths)

            info.AddValue("6", PSDoverBW_Value)
            info.AddValue("6d", PSDoverBW_Default)
            info.AddValue("6m", PSDoverBW_Maths)

            info.AddValue("7", PSDoverNBW_Value)
            info.AddValue("7d", PSDoverNBW_Default)
            info.AddValue("7m", PSDoverNBW_Maths)

            info.AddValue("8", CN_Value)
            info.AddValue("8d", CN_Default)
            info.AddValue("8m", CN_Maths)

            info.AddValue("9", NecessaryBW_Value)
            info.AddValue("9d", NecessaryBW_Default)
            info.AddValue("9m", NecessaryBW_Maths)

            ' CByte throws OverflowException if the underlying value falls outside 0 to 255.
            info.AddValue("10", CByte(EmissionType))
            info.AddValue("10d", CByte(EmissionType_Default))
        End Sub
#End Region

    End Class

End Class
End Namespace
