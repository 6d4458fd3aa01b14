' Holds one notice's fields for editing in a PropertyGrid, keeping each field as display text plus
' a typed working value and a default. The cNoticeData constructor runs each Set method, which
' seeds all three forms, and ToNoticeData reads the typed values back through the Retrieve
' methods. ValidateUpdate routes each grid edit by property name to a field validator that parses
' the text into the typed value. On success it calls UpdateView; on failure it writes the old
' value back through the property descriptor. HideFieldsByType and the shared IsVisible functions
' decide which fields are shown for a given data type.
Imports System.ComponentModel

Namespace Coordination
Partial Class Data
    Partial Public Class gNoticeData
        Implements gUpdateView
        Implements System.Runtime.Serialization.ISerializable
        Implements ICloneable

        ''' <summary>
        ''' Visibility flags that start as True; HideFieldsByType clears showNoticeType and the two
        ''' tolerance flags for some data types, and nothing here sets them back to True.
        ''' </summary>
        Public showNoticeID As Boolean = True
        Public showAdmin As Boolean = True
        Public showNetworkOrganisation As Boolean = True
        Public showNoticeType As Boolean = True
        Public showEarthStationName As Boolean = True
        Public showSatelliteNetworkName As Boolean = True
        Public showNotificationReason As Boolean = True
        Public showOrbitalPosition As Boolean = True
        Public showEarthStationLocation As Boolean = True

        ''' <summary>
        ''' Turns edited longitude text into the X of EarthStationLocation_Value and keeps the
        ''' latitude (Y) that is already there. Blank input clears the X part: the whole point
        ''' becomes Nothing if the latitude text is also blank, otherwise X is zeroed. Text that
        ''' does not parse returns False, and ValidateUpdate then restores the old grid value.
        ''' </summary>
        Private Function ValidateUpdateEarthStationLongitude(ByVal objValue As Object) As Boolean
            Dim newLongitude As Single
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                '' Longitude is blank therefore we should set everything to blank
                If Me.EarthStationLocation.Latitude = "" Then '' Both are blank
                    Me.EarthStationLocation_Value = Nothing
                Else '' Only this one is blank
                    If Me.EarthStationLocation_Value IsNot Nothing Then
                        ' The stored latitude is kept, so a point of (30, 45) with its longitude
                        ' cleared becomes (0, 45).
                        Me.EarthStationLocation_Value = New PointF(0.0F, Me.EarthStationLocation_Value.Value.Y)
                    Else
                        Me.EarthStationLocation_Value = Nothing
                    End If
                End If
                Return True
            ElseIf Single.TryParse(objValue.ToString, newLongitude) Then '' We have a number to set
                ' The corrected value, not the typed one, is written back to the text so the grid
                ' shows what is stored. Input 12.5 on point (3, 40) gives (c, 40), where c is
                ' CorrectLongitude(12.5).
                newLongitude = ZendaDor.Antenna.GlobalRoutines.CorrectLongitude(newLongitude)
                Me.EarthStationLocation.Longitude = newLongitude.ToString

                If Me.EarthStationLocation_Value IsNot Nothing Then
                    Me.EarthStationLocation_Value = New PointF(newLongitude, Me.EarthStationLocation_Value.Value.Y)
                Else
                    ' With no earlier point, latitude starts at 0 until it is edited.
                    Me.EarthStationLocation_Value = New PointF(newLongitude, 0.0!)
                End If

                Return True
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateEarthStationLongitude.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Earth Station Longitude must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Mirrors the longitude validator on the Y component: blank input zeroes Y, or clears the
        ''' point if the longitude text is also blank. Numbers pass through CorrectLatitude, and
        ''' non-numeric text returns False so the edit is reverted.
        ''' </summary>
        Private Function ValidateUpdateEarthStationLatitude(ByVal objValue As Object) As Boolean
            Dim newLatitude As Single
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                '' Latitude is blank therefore we should set everything to blank
                If Me.EarthStationLocation.Longitude = "" Then '' Both are blank
                    Me.EarthStationLocation_Value = Nothing
                Else '' Only this one is blank
                    If Me.EarthStationLocation_Value IsNot Nothing Then
                        Me.EarthStationLocation_Value = New PointF(Me.EarthStationLocation_Value.Value.X, 0.0F)
                    Else
                        Me.EarthStationLocation_Value = Nothing
                    End If
                End If
                Return True
            ElseIf Single.TryParse(objValue.ToString, newLatitude) Then '' We have a number to set
                ' The corrected latitude is echoed back into the text so the grid and the typed
                ' point agree.
                newLatitude = ZendaDor.Antenna.GlobalRoutines.CorrectLatitude(newLatitude)
                Me.EarthStationLocation.Latitude = newLatitude.ToString

                If Me.EarthStationLocation_Value IsNot Nothing Then
                    Me.EarthStationLocation_Value = New PointF(Me.EarthStationLocation_Value.Value.X, newLatitude)
                Else
                    ' With no earlier point, longitude starts at 0 until it is edited.
                    Me.EarthStationLocation_Value = New PointF(0.0!, newLatitude)
                End If

                Return True
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateEarthStationLatitude.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Earth Station Latitude must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Initial load: the same point becomes the display StringPoint, the default that
        ''' ResetValueString reports under "Location", and the working value.
        ''' </summary>
        Private Sub SetEarthStationLocation(ByVal objValue As Nullable(Of PointF))
            Me.EarthStationLocation = New StringPoint(objValue)
            Me.EarthStationLocation_Default = objValue
            Me.EarthStationLocation_Value = objValue
        End Sub

        ''' <summary>
        ''' Returns the typed point, not the display text, so ToNoticeData gets the parsed and
        ''' corrected coordinates or Nothing.
        ''' </summary>
        Private Function RetrieveEarthStationLocation() As Nullable(Of PointF)
            Return Me.EarthStationLocation_Value
        End Function

        ''' <summary>
        ''' Text shown in the grid; the parsed number is held separately in
        ''' LongitudinalToleranceEast_Value.
        ''' </summary>
        Private _LongitudinalToleranceEast As String
        Public showLongitudinalToleranceEast As Boolean = True
        <DisplayName("Longitudinal Tolerance (East)"), [ReadOnly](False), Browsable(True), Description("Longitudinal tolerance in the easterly direction.")> Public Property LongitudinalToleranceEast As String
            Get
                Return Me._LongitudinalToleranceEast
            End Get
            Set(ByVal value As String)
                Me._LongitudinalToleranceEast = value
            End Set
        End Property

        ''' <summary>
        ''' True when the working value equals the default. Nullable Equals also treats two Nothing
        ''' values as equal.
        ''' </summary>
        Private Function ShouldSerializeLongitudinalToleranceEast() As Boolean
            Return Me.LongitudinalToleranceEast_Value.Equals(Me.LongitudinalToleranceEast_Default)
        End Function

        ''' <summary>
        ''' Restores both forms. A Nothing default becomes empty text, because Nullable ToString
        ''' gives "" when there is no value.
        ''' </summary>
        Private Sub ResetLongitudinalToleranceEast()
            Me.LongitudinalToleranceEast = Me.LongitudinalToleranceEast_Default.ToString
            Me.LongitudinalToleranceEast_Value = Me.LongitudinalToleranceEast_Default
        End Sub

        ''' <summary>
        ''' The grid has already stored the raw text in the property; this validator only updates
        ''' the typed value. Blank text becomes Nothing, "1.5" becomes 1.5, and anything else shows
        ''' a message and returns False so ValidateUpdate restores the old text.
        ''' </summary>
        Private Function ValidateUpdateLongitudinalToleranceEast(ByVal objValue As Object) As Boolean
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.LongitudinalToleranceEast_Value = Nothing
            ElseIf Single.TryParse(objValue.ToString, Nothing) Then
                Me.LongitudinalToleranceEast_Value = Single.Parse(objValue.ToString)
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateLongitudinalToleranceEast.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Longitudinal tolerance must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Loads the text, default and value together; a Nothing argument yields empty text.
        ''' </summary>
        Private Sub SetLongitudinalToleranceEast(ByVal objValue As Nullable(Of Single))
            Me.LongitudinalToleranceEast = objValue.ToString
            Me.LongitudinalToleranceEast_Default = objValue
            Me.LongitudinalToleranceEast_Value = objValue
        End Sub

        Private Function RetrieveLongitudinalToleranceEast() As Nullable(Of Single)
            Return Me.LongitudinalToleranceEast_Value
        End Function

        ''' <summary>
        ''' West tolerance follows the same text/value/default pattern as the east tolerance above.
        ''' </summary>
        Private _LongitudinalToleranceWest As String
        Public showLongitudinalToleranceWest As Boolean = True
        <DisplayName("Longitudinal Tolerance (West)"), [ReadOnly](False), Browsable(True), Description("Longitudinal tolerance in the westerly direction.")> Public Property LongitudinalToleranceWest As String
            Get
                Return Me._LongitudinalToleranceWest
            End Get
            Set(ByVal value As String)
                Me._LongitudinalToleranceWest = value
            End Set
        End Property

        ''' <summary>
        ''' True when the working value equals the default, including when both are Nothing.
        ''' </summary>
        Private Function ShouldSerializeLongitudinalToleranceWest() As Boolean
            Return Me.LongitudinalToleranceWest_Value.Equals(Me.LongitudinalToleranceWest_Default)
        End Function

        Private Sub ResetLongitudinalToleranceWest()
            Me.LongitudinalToleranceWest = Me.LongitudinalToleranceWest_Default.ToString
            Me.LongitudinalToleranceWest_Value = Me.LongitudinalToleranceWest_Default
        End Sub

        ''' <summary>
        ''' Same parsing rules as the east validator: blank gives Nothing, a number is stored, and
        ''' anything else is rejected and reverted.
        ''' </summary>
        Private Function ValidateUpdateLongitudinalToleranceWest(ByVal objValue As Object) As Boolean
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.LongitudinalToleranceWest_Value = Nothing
            ElseIf Single.TryParse(objValue.ToString, Nothing) Then
                Me.LongitudinalToleranceWest_Value = Single.Parse(objValue.ToString)
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateLongitudinalToleranceWest.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Longitudinal tolerance must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' A Nothing argument yields empty text, as on the east side.
        ''' </summary>
        Private Sub SetLongitudinalToleranceWest(ByVal objValue As Nullable(Of Single))
            Me.LongitudinalToleranceWest = objValue.ToString
            Me.LongitudinalToleranceWest_Default = objValue
            Me.LongitudinalToleranceWest_Value = objValue
        End Sub

        Private Function RetrieveLongitudinalToleranceWest() As Nullable(Of Single)
            Return Me.LongitudinalToleranceWest_Value
        End Function

        ''' <summary>
        ''' Plan ID is held only in its enum-typed form, with no separate text or working value; the
        ''' property itself is the value.
        ''' </summary>
        Private _PlanID As FilingData.NoticeData.typPlanID
        Public showPlanID As Boolean = True
        <DisplayName("Plan ID"), [ReadOnly](False), Browsable(True), Description("Plan identification code.")> Public Property PlanID As FilingData.NoticeData.typPlanID
            Get
                Return Me._PlanID
            End Get
            Set(ByVal value As FilingData.NoticeData.typPlanID)
                Me._PlanID = value
            End Set
        End Property

        ''' <summary>
        ''' True when the current plan ID equals the loaded default.
        ''' </summary>
        Private Function ShouldSerializePlanID() As Boolean
            Return Me.PlanID = Me.PlanID_Default
        End Function

        Private Sub ResetPlanID()
            Me.PlanID = Me.PlanID_Default
        End Sub

        ''' <summary>
        ''' Only the runtime type is checked; the empty Then branch means any value of the plan ID
        ''' type is accepted.
        ''' </summary>
        Private Function ValidateUpdatePlanID(ByVal objValue As Object) As Boolean
            If TypeOf (objValue) Is FilingData.NoticeData.typPlanID Then
            Else
                Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdatePlanID.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Plan ID is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' There is no _Value for plan ID, so setting the property and the default is the whole
        ''' load.
        ''' </summary>
        Private Sub SetPlanID(ByVal objValue As FilingData.NoticeData.typPlanID)
            Me.PlanID = objValue
            Me.PlanID_Default = objValue
        End Sub

        ''' <summary>
        ''' Returns the property directly, so edits made in the grid go straight into ToNoticeData.
        ''' </summary>
        Private Function RetrievePlanID() As FilingData.NoticeData.typPlanID
            Return Me.PlanID
        End Function

        ''' <summary>
        ''' True only for the two Appendix 8 data types.
        ''' </summary>
        Public Shared Function IsVisibleStrap(ByVal typData As gDataType) As Boolean
            Select Case typData
                Case gDataType.Appendix8_Victim, gDataType.Appendix8_Interferer
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Uses the same Appendix 8 pair as IsVisibleStrap.
        ''' </summary>
        Public Shared Function IsVisibleNGMA(ByVal typData As gDataType) As Boolean
            Select Case typData
                Case gDataType.Appendix8_Victim, gDataType.Appendix8_Interferer
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' True only for the two Appendix 30B Annex 4 data types.
        ''' </summary>
        Public Shared Function IsVisiblePlanStrap(ByVal typData As gDataType) As Boolean
            Select Case typData
                Case gDataType.Appendix30B_Annex4_Victim, gDataType.Appendix30B_Annex4_Interferer
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Uses the same Appendix 30B Annex 4 pair as IsVisiblePlanStrap.
        ''' </summary>
        Public Shared Function IsVisibleAP30BAggregateRefSituation(ByVal typData As gDataType) As Boolean
            Select Case typData
                Case gDataType.Appendix30B_Annex4_Victim, gDataType.Appendix30B_Annex4_Interferer
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Leaves every field at its type default, with all show flags True.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' A Nothing argument leaves the object as the parameterless constructor would. Otherwise
        ''' each Set call seeds text, default and value, so a later Reset returns to these loaded
        ''' values.
        ''' </summary>
        Public Sub New(ByVal _data As cNoticeData)
            If _data Is Nothing Then Exit Sub
            With _data
                Me.SetNoticeID(.NoticeID)
                Me.SetAdmin(.Admin)
                Me.SetNetworkOrganisation(.NetworkOrganisation)
                Me.SetEarthStationName(.EarthStationName)
                Me.SetEarthStationLocation(.EarthStationLocation)
                Me.SetSatelliteNetworkName(.SatelliteNetworkName)
                Me.SetNotificationReason(.NotificationReason)
                Me.SetNoticeType(.NoticeType)
                Me.SetOrbitalPosition(.OrbitalPosition)
                Me.SetLongitudinalToleranceEast(.LongitudinalToleranceEast)
                Me.SetLongitudinalToleranceWest(.LongitudinalToleranceWest)
                Me.SetPlanID(.PlanID)
            End With
        End Sub

        ''' <summary>
        ''' Builds a new cNoticeData from the typed Retrieve values, not from the grid text, so each
        ''' call returns a fresh instance.
        ''' </summary>
        Public Function ToNoticeData() As cNoticeData
            Dim returnValue As New cNoticeData
            returnValue.NoticeID = Me.RetrieveNoticeID
            returnValue.Admin = Me.RetrieveAdmin
            returnValue.NetworkOrganisation = Me.RetrieveNetworkOrganisation
            returnValue.NoticeType = Me.RetrieveNoticeType
            returnValue.EarthStationName = Me.RetrieveEarthStationName
            returnValue.EarthStationLocation = Me.RetrieveEarthStationLocation
            returnValue.SatelliteNetworkName = Me.RetrieveSatelliteNetworkName
            returnValue.NotificationReason = Me.RetrieveNotificationReason
            returnValue.OrbitalPosition = Me.RetrieveOrbitalPosition
            returnValue.LongitudinalToleranceEast = Me.RetrieveLongitudinalToleranceEast
            returnValue.LongitudinalToleranceWest = Me.RetrieveLongitudinalToleranceWest
            returnValue.PlanID = Me.RetrievePlanID
            ' Side effect: the newly built object also replaces cData.
            Me.cData = returnValue
            Return returnValue
        End Function

        ''' <summary>
        ''' Dispatches a grid edit by the changed descriptor's name, then either refreshes the view
        ''' or undoes the edit, and returns whether the edit was accepted.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As PropertyValueChangedEventArgs) As Boolean
            Dim objValue As Object = obj.ChangedItem.Value
            Dim oldValue As Object = obj.OldValue
            Dim returnValue As Boolean = False
            Select Case obj.ChangedItem.PropertyDescriptor.Name
                Case "NoticeID"
                    returnValue = Me.ValidateUpdateNoticeID(objValue)
                Case "Admin"
                    returnValue = Me.ValidateUpdateAdmin(objValue)
                Case "NetworkOrganisation"
                    returnValue = Me.ValidateUpdateNetworkOrganisation(objValue)
                Case "NoticeType"
                    returnValue = Me.ValidateUpdateNoticeType(objValue)
                Case "EarthStationName"
                    returnValue = Me.ValidateUpdateEarthStationName(objValue)
                Case "SatelliteNetworkName"
                    returnValue = Me.ValidateUpdateSatelliteNetworkName(objValue)
                Case "NotificationReason"
                    returnValue = Me.ValidateUpdateNotificationReason(objValue)
                Case "OrbitalPosition"
                    ' The orbital position validator is the only one here that also receives the
                    ' previous value.
                    returnValue = Me.ValidateUpdateOrbitalPosition(objValue, oldValue)
                Case "Longitude"
                    ' Longitude and Latitude arrive as child items of the location; only children
                    ' of a parent named "Earth Station Location" are validated. Any other parent
                    ' leaves returnValue False, so the edit is reverted.
                    If obj.ChangedItem.Parent.PropertyDescriptor.Name <> "Earth Station Location" Then
                    Else
                        returnValue = Me.ValidateUpdateEarthStationLongitude(objValue)
                    End If
                Case "Latitude"
                    If obj.ChangedItem.Parent.PropertyDescriptor.Name <> "Earth Station Location" Then
                    Else
                        returnValue = Me.ValidateUpdateEarthStationLatitude(objValue)
                    End If
                Case "LongitudinalToleranceEast"
                    returnValue = Me.ValidateUpdateLongitudinalToleranceEast(objValue)
                Case "LongitudinalToleranceWest"
                    returnValue = Me.ValidateUpdateLongitudinalToleranceWest(objValue)
                Case "PlanID"
                    returnValue = Me.ValidateUpdatePlanID(objValue)
                Case Else
                    ' Unknown property names are always rejected; choosing the second button
                    ' ("Contact Support") sends the property name to support.
                    If Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        Dim contactSubject As String = "ZendaDor Support Request"
                        Dim contactMessage As String = "Error Message: Coordination.Data.gNoticeData.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name() & "'"
                        Main.ContactSupport(contactSubject, contactMessage)
                    End If
                    returnValue = False
            End Select
            If returnValue Then
                Me.UpdateView()
            Else
                ' Reverts the edit. The descriptor may belong to a nested object rather than this
                ' class: for a Latitude edit it belongs to the location's StringPoint, so the old
                ' value is written to ChangedItem.Parent.Value instead of Me.
                Dim target As Object = Me
                If Not obj.ChangedItem.PropertyDescriptor.ComponentType.IsInstanceOfType(Me) Then target = obj.ChangedItem.Parent.Value
                obj.ChangedItem.PropertyDescriptor.SetValue(target, obj.OldValue)
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' The default, All, matches no case, so the call only refreshes the view. Flags are only
        ''' cleared, so calls with different types add up.
        ''' </summary>
        Public Sub HideFieldsByType(Optional ByVal typData As gDataType = gDataType.All)
            Select Case typData
                Case gDataType.Appendix8_Victim, gDataType.Appendix8_Interferer
                    Me.showNoticeType = False
                Case gDataType.Appendix30B_Annex4_Victim, gDataType.Appendix30B_Annex4_Interferer
                    Me.showNoticeType = False
                    Me.showLongitudinalToleranceEast = False
                    Me.showLongitudinalToleranceWest = False
                Case gDataType.CoverI_Victim, gDataType.CoverI_Interferer
                    Me.showNoticeType = False
                Case gDataType.PFDDownlink_Victim, gDataType.PFDDownlink_Interferer
                    Me.showNoticeType = False
                    Me.showLongitudinalToleranceEast = False
                    Me.showLongitudinalToleranceWest = False
            End Select
            Me.UpdateView()
        End Sub

        ''' <summary>
        ''' Gives the default value as text for a grid item, and "" for a null item, a null
        ''' descriptor, or an unlisted name. Enum fields go through their TypeConverter so the text
        ''' matches what the grid shows.
        ''' </summary>
        Public Function ResetValueString(ByVal obj As GridItem) As String
            If obj Is Nothing OrElse obj.PropertyDescriptor Is Nothing Then Return ""
            Select Case obj.PropertyDescriptor.Name
                Case "NoticeID"
                    Return Me.NoticeID_Default.ToString
                Case "Admin"
                    Return Me.Admin_Default
                Case "NetworkOrganisation"
                    Return Me.NetworkOrganisation_Default
                Case "NoticeType"
                    Return ComponentModel.TypeDescriptor.GetConverter(Me.NoticeType_Default).ConvertToString(Me.NoticeType_Default)
                Case "EarthStationName"
                    Return Me.EarthStationName_Default
                Case "SatelliteNetworkName"
                    Return Me.SatelliteNetworkName_Default
                Case "NotificationReason"
                    Return ComponentModel.TypeDescriptor.GetConverter(Me.NotificationReason_Default).ConvertToString(Me.NotificationReason_Default)
                Case "OrbitalPosition"
                    Return Me.OrbitalPosition_Default.ToString
                Case "Location"
                    ' Keyed on "Location", while ValidateUpdate handles the location's children as
                    ' "Longitude" and "Latitude". A Nothing point gives "".
                    Return Me.EarthStationLocation_Default.ToString
                Case "LongitudinalToleranceEast"
                    Return Me.LongitudinalToleranceEast_Default.ToString
                Case "LongitudinalToleranceWest"
                    Return Me.LongitudinalToleranceWest_Default.ToString
                Case "PlanID"
                    Return ComponentModel.TypeDescriptor.GetConverter(Me.PlanID_Default).ConvertToString(Me.PlanID_Default)
                Case Else
                    Return ""
            End Select
        End Function

        Public Overrides Function ToString() As String
            ' Earth-station notices read "NoticeID, EarthStationName, SatelliteNetworkName
            ' (NotificationReason)"; other notices leave out the earth station name.
            If Me.IsEarthStation Then Return NoticeID & ", " & Me.EarthStationName & ", " & Me.SatelliteNetworkName & " (" & Me.NotificationReason.ToString & ")" Else Return NoticeID & ", " & Me.SatelliteNetworkName & " (" & Me.NotificationReason.ToString & ")"
        End Function

        ''' <summary>
        ''' Maps internal property names to display labels, and any unlisted name to "Notice".
        ''' "EarthStationLocation" maps to the same text that ValidateUpdate compares a Longitude or
        ''' Latitude item's parent name against.
        ''' </summary>
        Public Function PropertyName(ByVal strProperty As String) As String
            Select Case strProperty
                Case "NoticeID"
                    Return "Notice ID"
                Case "Admin"
                    Return "Admin"
                Case "NetworkOrganisation"
                    Return "Network Organisation"
                Case "NoticeType"
                    Return "Notice Type"
                Case "EarthStationName"
                    Return "Earth Station Name"
                Case "EarthStationLocation"
                    Return "Earth Station Location"
                Case "SatelliteNetworkName"
                    Return "Satellite Network Name"
                Case "NotificationReason"
                    Return "Notification Reason"
                Case "OrbitalPosition"
                    Return "Orbital Position"
                Case "LongitudinalToleranceEast"
                    Return "Longitudinal Tolerance East"
                Case "LongitudinalToleranceWest"
                    Return "Longitudinal Tolerance West"
                Case "PlanID"
                    Return "Plan ID"
                Case Else
                    Return "Notice"
            End Select
        End Function

    End Class
End Class
End Namespace
