' Defines how notice fields are looked up for comparison, and the editable property set of a
' notice. The nested item class pairs a field with a search-value kind, and its lookup routines
' resolve string keys against beam, group, earth station, emission, frequency and limit objects,
' returning one IComparable or a list of them. A missing object gives Nothing or an empty list,
' and an unknown key throws, except in the custom lookup. The notice class shows string properties
' in a property grid, each with a Default field captured by its Set routine and, for parsed types,
' a typed Value field updated by its ValidateUpdate routine and read back by its Retrieve routine.
' Orbital position changes go through the MoveOrbitalPositionRoutine event and are applied only
' when blnFailed stays unset after it is raised.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports WeifenLuo.WinFormsUI.Docking
Imports ZendaDor.Coordination.FreqCoordination

Namespace Coordination
    Partial Public Class Data
        Partial Public Class cDataFieldItem
            Implements IEquatable(Of cDataFieldItem)

            ''' <summary>
            ''' Kind of value a search field holds, stored in one byte; members are numbered from
            ''' zero in declaration order, so inserting a member renumbers every member after it.
            ''' </summary>
            Public Enum typSearchItem As Byte
                typString
                typBoolean
                typInteger
                typNumeric
                typDate
                typAdmin
                typNtfRsn
                typDirection
                typBeamAntenna
                typPolarization
                typConformityWithRR
                typAssociatedEarthStation
                typEmission
                typFrequencyBand
                typServiceClass
            End Enum

            ''' <summary>
            ''' The lookup routines below take their key as a strKey argument rather than reading
            ''' Field, so callers must pass it in themselves.
            ''' </summary>
            Public Field As String
            Public Type As typSearchItem

#Region "Comparison Routines"
            ''' <summary>
            ''' Maps a beam key to one comparable value; a Nothing beam gives Nothing so an absent
            ''' beam can be compared rather than failing, while a key outside DIRECTION, NAME and
            ''' GAIN throws.
            ''' </summary>
            Private Function LookupBeamValue(ByVal strKey As String, ByVal obj As cBeamData) As IComparable
                If obj Is Nothing Then Return Nothing

                Select Case strKey
                    Case "DIRECTION"
                        Return obj.Direction
                    Case "NAME"
                        Return obj.Name
                    Case "GAIN"
                        Return obj.Gain
                    Case Else
                        Throw New Exception("Field not known")
                End Select
            End Function

            ''' <summary>
            ''' Same pattern for group data, covering identifiers, receipt date, RR conformity
            ''' findings, polarization, noise and service area number; any other key throws.
            ''' </summary>
            Private Function LookupGroupValue(ByVal strKey As String, ByVal obj As cGroupData) As IComparable
                If obj Is Nothing Then Return Nothing

                Select Case strKey
                    Case "GRP_ID"
                        Return obj.GroupID
                    Case "REGULATORY_DATE_RECEIPT"
                        Return obj.RegulatoryDateReceipt
                    Case "CONFORMITY_WITH_RR"
                        Return obj.FindingsConfirmityWithRR
                    Case "POLARIZATION_TYPE"
                        Return obj.Polarization
                    Case "POLARIZATION_ANGLE"
                        Return obj.PolarizationAngle
                    Case "NOISE"
                        Return obj.Noise
                    Case "SRV_AREA_NO"
                        Return obj.SANumber
                    Case Else
                        Throw New Exception("Field not known")
                End Select
            End Function

            ''' <summary>
            ''' Multi-valued counterpart for groups: SRV_CLS copies every service class into a new
            ''' list, so a group with no classes gives an empty list and a Nothing group also gives
            ''' an empty list, never Nothing.
            ''' </summary>
            Private Function LookupGroupList(ByVal strKey As String, ByVal obj As cGroupData) As Generic.List(Of IComparable)
                Dim lstItems As New List(Of IComparable)
                If obj Is Nothing Then Return lstItems

                Select Case strKey
                    Case "SRV_CLS"
                        For Each objItem In obj.ServiceClasses
                            lstItems.Add(objItem)
                        Next

                        Return lstItems
                    Case Else
                        Throw New Exception("Field not known")
                End Select
            End Function

            ''' <summary>
            ''' Maps an associated earth station key to a comparable value; unknown keys throw and a
            ''' Nothing station gives Nothing.
            ''' </summary>
            Private Function LookupESValue(ByVal strKey As String, ByVal obj As cAssociatedEarthStationData) As IComparable
                If obj Is Nothing Then Return Nothing

                Select Case strKey
                    Case "NAME"
                        Return obj.Name
                    Case "TYPE"
                        Return obj.Type
                    Case "NOISE"
                        Return obj.Noise
                    Case "ANTENNA"
                        ' The antenna is turned into its string form so the result is IComparable
                        ' whatever the antenna type; a missing antenna yields Nothing instead of
                        ' failing on ToString.
                        If obj.CoAntenna Is Nothing Then Return Nothing
                        Return obj.CoAntenna.ToString
                    Case Else
                        Throw New Exception("Field not known")
                End Select
            End Function

            ''' <summary>
            ''' Maps an emission key to its name, type, bandwidth, power, PSD or C/N value; ten keys
            ''' are recognised and any other throws.
            ''' </summary>
            Private Function LookupEmissValue(ByVal strKey As String, ByVal obj As cEmissionData) As IComparable
                If obj Is Nothing Then Return Nothing

                Select Case strKey
                    Case "NAME"
                        Return obj.Name
                    Case "TYPE"
                        Return obj.EmissionType
                    Case "NEC_BW"
                        Return obj.NecessaryBandwidth
                    Case "MAX_POWER"
                        Return obj.MaxPower
                    Case "MIN_POWER"
                        Return obj.MinPower
                    Case "MAX_PSD"
                        Return obj.MaxPSD
                    Case "MIN_PSD"
                        Return obj.MinPSD
                    Case "PSD_BW"
                        Return obj.PSDoverBW
                    Case "PSD_NBW"
                        Return obj.PSDoverNBW
                    Case "CN"
                        Return obj.CN
                    Case Else
                        Throw New Exception("Field not known")
                End Select
            End Function

            ''' <summary>
            ''' BAND collects every band that Options.Options.FreqBands.RetrieveBands returns for
            ''' the frequency, so one frequency can give several bands or none; a Nothing frequency
            ''' gives an empty list.
            ''' </summary>
            Private Function LookupFreqList(ByVal strKey As String, ByVal obj As Frequency) As Generic.List(Of IComparable)
                Dim lstItems As New List(Of IComparable)
                If obj Is Nothing Then Return lstItems

                Select Case strKey
                    Case "BAND"
                        Dim objBands As New FrequencyBands

                        For Each objBand In Options.Options.FreqBands.RetrieveBands(obj)
                            lstItems.Add(objBand)
                        Next

                        Return lstItems
                    Case Else
                        Throw New Exception("Field not known")
                End Select
            End Function

            ''' <summary>
            ''' Unlike the other lookups, an unknown key or an object of the wrong kind returns
            ''' Nothing rather than throwing.
            ''' </summary>
            Private Function LookupCustomValue(ByVal strKey As String, ByVal obj As Object) As IComparable
                If obj Is Nothing Then Return Nothing

                Select Case strKey
                    Case "PFDLIMITNAME"
                        If TypeOf obj Is PFD_Downlink_Limits.interfaceLimit Then
                            Dim objLimitInterface As PFD_Downlink_Limits.interfaceLimit = obj

                            ' A limit that is itself IComparable is returned whole so its own
                            ' ordering is used; otherwise its Name string stands in as the
                            ' comparable value.
                            If TypeOf objLimitInterface Is IComparable Then
                                Return DirectCast(objLimitInterface, IComparable)
                            Else
                                Return objLimitInterface.Name
                            End If
                        End If

                        Return Nothing
                    Case Else
                        Return Nothing
                End Select
            End Function

#End Region

        End Class

        <Serializable()> Partial Public Class gNoticeData
            Implements gUpdateView, ISerializable, ICloneable

            ''' <summary>
            ''' Raised through OnMoveOrbitalPositionRoutine by both the validate and reset paths of
            ''' the orbital position; after the call the code reads blnFailed on the arguments to
            ''' decide whether to apply the move.
            ''' </summary>
            <NonSerialized> Public Event MoveOrbitalPositionRoutine As EventHandler(Of MoveEventArgs)

            ''' <summary>
            ''' Untyped object held with the notice and marked NonSerialized.
            ''' </summary>
            <NonSerialized> Public cData As Object

            ''' <summary>
            ''' Text shown and edited in the grid; the typed number lives in NoticeID_Value and the
            ''' baseline in NoticeID_Default, so the three must be kept in step.
            ''' </summary>
            <Description("Notice Identifier."),
            DisplayName("Notice ID"),
            NotifyParentProperty(True),
            [ReadOnly](False),
            Browsable(True)>
            Public Property NoticeID As String

            Private NoticeID_Default As Nullable(Of Integer)

            Public NoticeID_Value As Nullable(Of Integer)
            ''' <summary>
            ''' Compares the current parsed value with the one captured by SetNoticeID; Nullable
            ''' Equals treats two empty values as equal.
            ''' </summary>
            Private Function ShouldSerializeNoticeID() As Boolean
                Return NoticeID_Value.Equals(NoticeID_Default)
            End Function
            ''' <summary>
            ''' Restores both the text and the value to the baseline; an empty default gives an
            ''' empty string, since an empty Nullable's ToString returns "".
            ''' </summary>
            Private Sub ResetNoticeID()
                NoticeID = NoticeID_Default.ToString

                NoticeID_Value = NoticeID_Default
            End Sub
            ''' <summary>
            ''' Parses edited input into NoticeID_Value: for example "42" stores 42 and returns
            ''' True, "4.2" shows the format message and returns False leaving the value unchanged,
            ''' and Nothing or "" clears the value and is accepted.
            ''' </summary>
            Private Function ValidateUpdateNoticeID(ByVal objValue As Object) As Boolean
                If Not objValue Is Nothing AndAlso objValue.ToString <> "" Then
                    Dim intValue As Integer
                    If Integer.TryParse(objValue.ToString, intValue) Then
                        NoticeID_Value = intValue
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateNoticeID.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Notice ID must be an integer value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    NoticeID_Value = Nothing
                End If

                Return True
            End Function
            ''' <summary>
            ''' Loads a value from the data, setting the display text, the baseline and the current
            ''' value together so a later reset returns to it.
            ''' </summary>
            Private Sub SetNoticeID(ByVal objValue As Nullable(Of Integer))
                NoticeID = objValue.ToString
                NoticeID_Default = objValue
                NoticeID_Value = objValue
            End Sub
            Private Function RetrieveNoticeID() As Nullable(Of Integer)
                Return NoticeID_Value
            End Function

            <DisplayName("Administration"),
            Description("Name of the administration."),
            TypeConverterAttribute(GetType(AdminConverter)),
            [ReadOnly](False),
            Browsable(True)>
            Public Property Admin As String

            Private Admin_Default As String
            Private Function ShouldSerializeAdmin() As Boolean
                ' VB string equality treats Nothing and "" as equal, so an unset default matches
                ' an empty administration.
                Return Admin = Admin_Default
            End Function
            Private Sub ResetAdmin()
                Admin = Admin_Default
            End Sub
            ''' <summary>
            ''' Any administration text is accepted; AdminConverter on the property supplies the
            ''' grid editing.
            ''' </summary>
            Private Function ValidateUpdateAdmin(ByVal objValue As Object) As Boolean
                Return True
            End Function
            ''' <summary>
            ''' Records both the display value and the baseline; there is no separate typed Value
            ''' field for this property.
            ''' </summary>
            Private Sub SetAdmin(ByVal objValue As String)
                Admin = objValue.ToString
                Admin_Default = objValue
            End Sub
            Private Function RetrieveAdmin() As String
                Return Admin
            End Function

            <DisplayName("Network Organisation"),
            Description("Name of the network organisation."),
            [ReadOnly](False),
            Browsable(True)>
            Public Property NetworkOrganisation As String

            Private NetworkOrganisation_Default As String
            Private Function ShouldSerializeNetworkOrganisation() As Boolean
                ' Same string comparison against the baseline as the administration.
                Return NetworkOrganisation = NetworkOrganisation_Default
            End Function
            Private Sub ResetNetworkOrganisation()
                NetworkOrganisation = NetworkOrganisation_Default
            End Sub
            Private Function ValidateUpdateNetworkOrganisation(ByVal objValue As Object) As Boolean
                Return True
            End Function
            ''' <summary>
            ''' Assigns the text and the baseline without calling ToString, so Nothing is stored as
            ''' is.
            ''' </summary>
            Private Sub SetNetworkOrganisation(ByVal objValue As String)
                NetworkOrganisation = objValue
                NetworkOrganisation_Default = objValue
            End Sub
            Private Function RetrieveNetworkOrganisation() As String
                Return NetworkOrganisation
            End Function

            ''' <summary>
            ''' Enum-typed, so the grid edits the enum directly and no separate Value field is
            ''' needed.
            ''' </summary>
            <DisplayName("Notice Type"),
            Description("Type of the notice."),
            [ReadOnly](False),
            Browsable(True)>
            Public Property NoticeType As FilingData.NoticeData.typNoticeType

            Private NoticeType_Default As FilingData.NoticeData.typNoticeType
            Private Function ShouldSerializeNoticeType() As Boolean
                Return NoticeType = NoticeType_Default
            End Function
            Private Sub ResetNoticeType()
                NoticeType = NoticeType_Default
            End Sub
            ''' <summary>
            ''' Rejects any value that is not of the notice type enum, with a message, before it is
            ''' stored.
            ''' </summary>
            Private Function ValidateUpdateNoticeType(ByVal objValue As Object) As Boolean
                If Not TypeOf objValue Is FilingData.NoticeData.typNoticeType Then
                    Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateNoticeType.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Notice Type is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If

                Return True
            End Function
            ''' <summary>
            ''' Stores the type as both the current value and the baseline; the orbital position
            ''' check reads NoticeType to decide whether an empty position is allowed.
            ''' </summary>
            Private Sub SetNoticeType(ByVal objValue As FilingData.NoticeData.typNoticeType)
                NoticeType = objValue
                NoticeType_Default = objValue
            End Sub
            Private Function RetrieveNoticeType() As FilingData.NoticeData.typNoticeType
                Return NoticeType
            End Function

            <DisplayName("Earth Station Name"),
            Description("Name of the earth station."),
            NotifyParentProperty(True),
            [ReadOnly](False),
            Browsable(True)>
            Public Property EarthStationName As String

            Private EarthStationName_Default As String
            Private Function ShouldSerializeEarthStationName() As Boolean
                Return EarthStationName = EarthStationName_Default
            End Function
            Private Sub ResetEarthStationName()
                EarthStationName = EarthStationName_Default
            End Sub
            ''' <summary>
            ''' Accepts any earth station name without checks.
            ''' </summary>
            Private Function ValidateUpdateEarthStationName(ByVal objValue As Object) As Boolean
                Return True
            End Function
            Private Sub SetEarthStationName(ByVal objValue As String)
                EarthStationName = objValue
                EarthStationName_Default = objValue
            End Sub
            Private Function RetrieveEarthStationName() As String
                Return EarthStationName
            End Function

            <DisplayName("Satellite Network Name"),
            Description("Name of the satellite network."),
            NotifyParentProperty(True),
            [ReadOnly](False),
            Browsable(True)>
            Public Property SatelliteNetworkName As String

            Private SatelliteNetworkName_Default As String
            Private Function ShouldSerializeSatelliteNetworkName() As Boolean
                Return SatelliteNetworkName = SatelliteNetworkName_Default
            End Function
            Private Sub ResetSatelliteNetworkName()
                SatelliteNetworkName = SatelliteNetworkName_Default
            End Sub
            ''' <summary>
            ''' Accepts any network name without checks.
            ''' </summary>
            Private Function ValidateUpdateSatelliteNetworkName(ByVal objValue As Object) As Boolean
                Return True
            End Function
            ''' <summary>
            ''' Calls ToString on the input before storing it as the display value, while the
            ''' baseline keeps the input itself.
            ''' </summary>
            Private Sub SetSatelliteNetworkName(ByVal objValue As String)
                SatelliteNetworkName = objValue.ToString

                SatelliteNetworkName_Default = objValue
            End Sub
            Private Function RetrieveSatelliteNetworkName() As String
                Return SatelliteNetworkName
            End Function

            <DisplayName("Notification Reason"),
            Description("Notification reason associated with the satellite network."),
            NotifyParentProperty(True),
            [ReadOnly](False),
            Browsable(True)>
            Public Property NotificationReason As FilingData.NoticeData.typNotificationReason

            Private NotificationReason_Default As FilingData.NoticeData.typNotificationReason
            Private Function ShouldSerializeNotificationReason() As Boolean
                Return NotificationReason = NotificationReason_Default
            End Function
            Private Sub ResetNotificationReason()
                NotificationReason = NotificationReason_Default
            End Sub
            ''' <summary>
            ''' Same enum type check as the notice type, with its own message key.
            ''' </summary>
            Private Function ValidateUpdateNotificationReason(ByVal objValue As Object) As Boolean
                If Not TypeOf objValue Is FilingData.NoticeData.typNotificationReason Then
                    Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateNotificationReason.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Notification Reason is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Return False
                End If

                Return True
            End Function
            Private Sub SetNotificationReason(ByVal objValue As FilingData.NoticeData.typNotificationReason)
                NotificationReason = objValue
                NotificationReason_Default = objValue
            End Sub
            Private Function RetrieveNotificationReason() As FilingData.NoticeData.typNotificationReason
                Return NotificationReason
            End Function

            ''' <summary>
            ''' Display text for the longitude; the parsed number lives in OrbitalPosition_Value and
            ''' the baseline in OrbitalPosition_Default.
            ''' </summary>
            <DisplayName("Orbital Position"),
            Description("Orbital longitude of the satellite network."),
            [ReadOnly](False),
            Browsable(True)>
            Public Property OrbitalPosition As String

            Private OrbitalPosition_Default As Nullable(Of Single)

            Public OrbitalPosition_Value As Nullable(Of Single)
            Private Function ShouldSerializeOrbitalPosition() As Boolean
                Return OrbitalPosition_Value.Equals(OrbitalPosition_Default)
            End Function
            ''' <summary>
            ''' Runs only when both a baseline and a current position exist; otherwise nothing
            ''' changes, so a position that was empty cannot be reset this way.
            ''' </summary>
            Private Sub ResetOrbitalPosition()
                If OrbitalPosition_Default.HasValue AndAlso OrbitalPosition_Value.HasValue Then
                    ' The target is the baseline longitude and the old value is sent as the
                    ' current position's text, as in validation, so handlers can move associated
                    ' carriers.
                    Dim objEventArgs As New MoveEventArgs(OrbitalPosition_Default.Value, OrbitalPosition_Value.Value.ToString)
                    OnMoveOrbitalPositionRoutine(objEventArgs)

                    If Not objEventArgs.blnFailed Then
                        'Update orbital position and any associated carriers
                        OrbitalPosition = OrbitalPosition_Default.ToString

                        OrbitalPosition_Value = OrbitalPosition_Default
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Example: "370" is parsed to 370, passed through CorrectLongitude, and the corrected
            ''' longitude is sent in the event; if blnFailed comes back set, the text and value stay
            ''' as they were and False is returned.
            ''' </summary>
            Private Function ValidateUpdateOrbitalPosition(ByVal objValue As Object, ByVal objOldValue As Object) As Boolean
                If Not objValue Is Nothing AndAlso objValue.ToString <> "" Then
                    Dim singleValue As Single
                    If Single.TryParse(objValue.ToString, singleValue) Then
                        'Ensure longitude within constraints
                        Dim singleNewLongitude As Single = Antenna.GlobalRoutines.CorrectLongitude(singleValue)
                        ' The previous value travels as a string, so the arguments carry the new
                        ' longitude as a number and the old one as text.
                        Dim objEventArgs As New MoveEventArgs(singleNewLongitude, objOldValue.ToString)

                        OnMoveOrbitalPositionRoutine(objEventArgs)

                        If Not objEventArgs.blnFailed Then
                            'Update orbital position and any associated carriers
                            OrbitalPosition = singleNewLongitude.ToString

                            OrbitalPosition_Value = singleNewLongitude
                        End If

                        Return Not objEventArgs.blnFailed
                    Else
                        Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateOrbitalPosition.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Orbital position must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                Else
                    ' Empty input is refused for geostationary notices, which need a position; any
                    ' other notice type clears the value and accepts.
                    Select Case NoticeType
                        Case FilingData.NoticeData.typNoticeType.Geo
                            Main.MessageBox(Nothing, "Coordination.Data.gNoticeData.ValidateUpdateOrbitalPosition.InvalidValue", "Invalid Value", frmMessage.enumMessage.typExclamation, "Must specify an orbital position for a geostationary network.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                            Return False
                        Case Else
                            OrbitalPosition_Value = Nothing

                            Return True
                    End Select
                End If
            End Function
            ''' <summary>
            ''' Loads the position from the data as text, baseline and current value at once,
            ''' without raising the move event.
            ''' </summary>
            Private Sub SetOrbitalPosition(ByVal objValue As Nullable(Of Single))
                OrbitalPosition = objValue.ToString
                OrbitalPosition_Default = objValue
                OrbitalPosition_Value = objValue
            End Sub
            Private Function RetrieveOrbitalPosition() As Nullable(Of Single)
                Return OrbitalPosition_Value
            End Function

            <DisplayName("Earth Station Location"),
            Description("Earth Station Location."),
            TypeConverterAttribute(GetType(ExpandableObjectConverter)),
            [ReadOnly](False),
            Browsable(True)>
            Public Property EarthStationLocation As StringPoint

            ''' <summary>
            ''' StringPoint is the editable grid form, expanded by ExpandableObjectConverter; the
            ''' PointF pair holds the numeric location and its baseline.
            ''' </summary>
            Private EarthStationLocation_Default As Nullable(Of PointF)

            Public EarthStationLocation_Value As Nullable(Of PointF)
            Private Function ShouldSerializeEarthStationLocation() As Boolean
                ' Compares the current point with the baseline; both empty counts as equal.
                Return EarthStationLocation_Value.Equals(EarthStationLocation_Default)
            End Function
            ''' <summary>
            ''' Builds a new StringPoint from the baseline so the grid object is replaced, then
            ''' matches the numeric value to it.
            ''' </summary>
            Private Sub ResetEarthStationLocation()
                EarthStationLocation = New StringPoint(EarthStationLocation_Default)

                EarthStationLocation_Value = EarthStationLocation_Default
            End Sub

            ''' <summary>
            ''' East and west tolerances follow the same Default and Value pairing as the orbital
            ''' position, kept as separate nullable singles for each direction.
            ''' </summary>
            Private LongitudinalToleranceEast_Default As Nullable(Of Single)
            Public LongitudinalToleranceEast_Value As Nullable(Of Single)

            Private LongitudinalToleranceWest_Default As Nullable(Of Single)
            Public LongitudinalToleranceWest_Value As Nullable(Of Single)

            ''' <summary>
            ''' Baseline plan identifier, held as the notice plan enum.
            ''' </summary>
            Private PlanID_Default As FilingData.NoticeData.typPlanID

        End Class

    End Class

End Namespace
