''' <summary>
''' Hosts an editor for a built-in earth station antenna, working on its own clone of the data
''' passed to Initialize, which callers read back through the public Data field. Initialize fills
''' the type combo from the enum and calls DisplayData, which writes each stored value into its text
''' box and selects the matching type. Each text edit runs that field's validator, which stores a
''' parsed value in Data or marks the box through the error provider. Changing the type enables only
''' the fields the type needs and revalidates all four. DataChanged tells the host that Data may
''' have changed.
''' </summary>
Public Class ctrlAntenna_EarthStation_BuiltIn
    'Data
    Public Data As New Antenna_EarthStation.BuiltIn

    Public Event DataChanged As EventHandler
    ''' <summary>
    ''' Suppresses the per-field DataChanged events while the first DisplayData fills the boxes.
    ''' DisplayData clears it and nothing sets it back to True, so a later Initialize raises
    ''' DataChanged for each field it sets.
    ''' </summary>
    Private blnInitializing As Boolean = True

    Public Sub Initialize(ByVal _data As Antenna_EarthStation.BuiltIn)
        ' Edits go to this copy, so the caller's object stays as it was until the caller reads
        ' Data.
        Data = CType(_data.Clone, Antenna_EarthStation.BuiltIn)

        'Fill combo
        Me.cmbType.Items.Clear()
        ' Every enum value is added as a boxed enum, which is why DisplayData and the selection
        ' handler test items with TypeOf.
        For Each enum_member As Antenna_EarthStation.BuiltIn.typAntenna In [Enum].GetValues(GetType(Antenna_EarthStation.BuiltIn.typAntenna))
            Me.cmbType.Items.Add(enum_member)
        Next

        'Display data
        DisplayData()
    End Sub

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, System.EventArgs.Empty)
    End Sub

    Private Sub DisplayData()
        'Gain
        If Data.sngGainMax.HasValue Then
            ' Setting Text raises txt_TextChanged, so each assignment here also revalidates the
            ' field and rewrites the stored value from the displayed text.
            txtGain.Text = Data.sngGainMax.Value.ToString
        Else
            txtGain.Text = ""
        End If

        'Efficiency
        If Data.sngEfficiency.HasValue Then
            ' Efficiency is stored as a fraction and shown as a percentage: a stored 0.65 displays
            ' as "65", and ValidateEfficiency divides by 100 on the way back.
            txtEfficiency.Text = (Data.sngEfficiency.Value * 100).ToString
        Else
            txtEfficiency.Text = ""
        End If

        'Diameter
        If Data.sngDiameter.HasValue Then
            txtDiameter.Text = Data.sngDiameter.Value.ToString
        Else
            txtDiameter.Text = ""
        End If

        'Beamwidth
        If Data.sngBeamWidth.HasValue Then
            txtBeamwidth.Text = Data.sngBeamWidth.Value.ToString
        Else
            txtBeamwidth.Text = ""
        End If

        'Selected antenna
        For Each item As Object In cmbType.Items
            If TypeOf item Is Antenna_EarthStation.BuiltIn.typAntenna Then
                If CType(item, Antenna_EarthStation.BuiltIn.typAntenna) = Data.type Then
                    ' Setting SelectedItem raises cmbType_SelectedIndexChanged, which sets the
                    ' Enabled states and revalidates every field. If no item matches Data.type,
                    ' nothing is selected and the Enabled states stay as they were.
                    cmbType.SelectedItem = item
                    Exit For
                End If
            End If
        Next

        'Done
        blnInitializing = False
        ' Raised once after all fields and the type are shown, so the host gets a single notice
        ' for the whole load.
        OnDataChanged()
    End Sub

    ''' <summary>
    ''' Empty text always clears the stored gain. When the type does not need gain, non-empty text
    ''' is not parsed and the result is True. A value that fails to parse or is out of range leaves
    ''' the earlier stored value unchanged. For example, "120" is flagged and the previous gain is
    ''' kept.
    ''' </summary>
    Private Function ValidateGain() As Boolean
        Dim decValue As Single

        'Clear error message
        err.SetError(txtGain, "")

        'Clear data if empty
        If txtGain.Text = "" Then Data.sngGainMax = Nothing

        'Check that is was entered if needed
        If Data.GainMaxNeeded Then
            If txtGain.Text = "" Then
                err.SetError(txtGain, "Gain must be set to a value between -99.9 and 99.9 dBi.")
                Return False
            End If

            'Check format
            If Single.TryParse(txtGain.Text, decValue) = False Then
                err.SetError(txtGain, "Unable to convert string into value.")
                Return False
            End If

            'Check the range
            If decValue < -99.9F OrElse decValue > 99.9F Then
                err.SetError(txtGain, "Gain must be set to a value between -99.9 and 99.9 dBi.")
                Return False
            Else
                Data.sngGainMax = decValue
                Return True
            End If
        Else : Return True
        End If
    End Function

    Private Function ValidateEfficiency() As Boolean
        Dim decValue As Single

        'Clear error message
        err.SetError(txtEfficiency, "")

        'Clear data if empty
        If txtEfficiency.Text = "" Then Data.sngEfficiency = Nothing

        'Check that is was entered if needed
        If Data.EfficiencyNeeded Then
            If txtEfficiency.Text = "" Then
                err.SetError(txtEfficiency, "Efficiency value must be set to a value between 0% and 100%.")
                Return False
            End If

            'Check format
            If Single.TryParse(txtEfficiency.Text, decValue) = False Then
                err.SetError(txtEfficiency, "Unable to convert string into value.")
                Return False
            End If

            'Check the range
            If decValue < 0 OrElse decValue > 100 Then
                err.SetError(txtEfficiency, "Efficiency value must be set to a value between 0% and 100%.")
                Return False
            Else
                ' Entering "65" stores 0.65. The range check runs on the percentage before the
                ' division, so "0" and "100" are both accepted.
                Data.sngEfficiency = decValue / 100
                Return True
            End If
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as ValidateGain: empty text clears the value, a field the type does
    ''' not need is accepted without parsing, and a rejected entry keeps the previous stored
    ''' diameter.
    ''' </summary>
    Private Function ValidateDiameter() As Boolean
        Dim decValue As Single

        'Clear error message
        err.SetError(txtDiameter, "")

        'Clear data if empty
        If txtDiameter.Text = "" Then Data.sngDiameter = Nothing

        'Check that is was entered if needed
        If Data.DiameterNeeded Then
            If txtDiameter.Text = "" Then
                err.SetError(txtDiameter, "Diameter value must be set to a value between 0.01 and 100 metres.")
                Return False
            End If

            'Check format
            If Single.TryParse(txtDiameter.Text, decValue) = False Then
                err.SetError(txtDiameter, "Unable to convert string into value.")
                Return False
            End If

            'Check the range
            If decValue < 0.01F OrElse decValue > 100 Then
                err.SetError(txtDiameter, "Diameter must be set to a value between 0.01 and 100 metres.")
                Return False
            Else
                Data.sngDiameter = decValue
                Return True
            End If
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as ValidateGain, with the range 0.001 to 360 degrees.
    ''' </summary>
    Private Function ValidateBeamwidth() As Boolean
        Dim decValue As Single

        'Clear error message
        err.SetError(txtBeamwidth, "")

        'Clear data if empty
        If txtBeamwidth.Text = "" Then Data.sngBeamWidth = Nothing

        'Check that is was entered if needed
        If Data.BeamwidthNeeded Then
            If txtBeamwidth.Text = "" Then
                err.SetError(txtBeamwidth, "Beamwidth must be set to a value between 0.001 and 360 degrees.")
                Return False
            End If

            'Check format
            If Single.TryParse(txtBeamwidth.Text, decValue) = False Then
                err.SetError(txtBeamwidth, "Unable to convert string into value.")
                Return False
            End If

            'Check the range
            If decValue < 0.001 OrElse decValue > 360 Then
                err.SetError(txtBeamwidth, "Beamwidth must be set to a value between 0.001 and 360 degrees.")
                Return False
            Else
                Data.sngBeamWidth = decValue
                Return True
            End If
        Else : Return True
        End If
    End Function

    ''' <summary>
    ''' One handler serves all four boxes and picks the validator by control name. The Boolean
    ''' results are discarded here, so the error provider mark is the only sign that an entry was
    ''' rejected.
    ''' </summary>
    Private Sub txt_TextChanged(sender As Object, e As EventArgs) Handles txtEfficiency.TextChanged, txtDiameter.TextChanged, txtGain.TextChanged, txtBeamwidth.TextChanged
        Dim txtSender As TextBox = CType(sender, TextBox)

        Select Case txtSender.Name
            Case txtGain.Name
                ValidateGain()
                ' DataChanged is raised even when validation failed, because clearing the text may
                ' still have set the stored value to Nothing.
                If blnInitializing = False Then OnDataChanged()
            Case txtEfficiency.Name
                ValidateEfficiency()
                If blnInitializing = False Then OnDataChanged()
            Case txtDiameter.Name
                ValidateDiameter()
                If blnInitializing = False Then OnDataChanged()
            Case txtBeamwidth.Name
                ValidateBeamwidth()
                If blnInitializing = False Then OnDataChanged()
        End Select
    End Sub

    Private Sub cmbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbType.SelectedIndexChanged
        ' Ignores the case where nothing is selected, which happens after Items.Clear or when no
        ' item matches.
        If TypeOf cmbType.SelectedItem Is Antenna_EarthStation.BuiltIn.typAntenna Then
            'Store selection
            Data.type = CType(cmbType.SelectedItem, Antenna_EarthStation.BuiltIn.typAntenna)

            'Gain
            lblGain.Enabled = Data.GainMaxNeeded
            ' The Enabled states change here, and every text box is revalidated below so error
            ' marks and stored values follow the new type.
            txtGain.Enabled = Data.GainMaxNeeded
            lblGainUnit.Enabled = Data.GainMaxNeeded

            'Efficiency
            lblEfficiency.Enabled = Data.EfficiencyNeeded
            txtEfficiency.Enabled = Data.EfficiencyNeeded
            lblEfficiencyUnit.Enabled = Data.EfficiencyNeeded

            'Diameter
            lblDiameter.Enabled = Data.DiameterNeeded
            txtDiameter.Enabled = Data.DiameterNeeded
            lblDiameterUnit.Enabled = Data.DiameterNeeded

            'Beamwidth
            lblBeamWidth.Enabled = Data.BeamwidthNeeded
            txtBeamwidth.Enabled = Data.BeamwidthNeeded
            lblBeamwidthUnit.Enabled = Data.BeamwidthNeeded

            'Revalidate for the new type
            ValidateGain()
            ValidateEfficiency()
            ValidateDiameter()
            ValidateBeamwidth()

            'Notify change
            If blnInitializing = False Then OnDataChanged()
        End If
    End Sub
End Class
