' Supplies the behaviour half of two property-grid wrappers: gNoticeData, for a coordination
' notice, and gBeamData, for one beam. Each property keeps a display value, a default and a show
' flag. The flags decide both which report variables are produced and which properties the grid
' shows, and notice type further limits both to orbital or earth-station fields. Notices serialize
' through numbered keys whose order and meaning must stay the same in the constructor and in
' GetObjectData. gBeamData copies a cBeamData in through its Set methods, which also fix each
' default, and copies the current values back out through ToBeamData.
Option Explicit On
Option Strict On

Imports System.Math
Imports SD = System.Drawing
Imports SDD = System.Drawing.Design
Imports SC = System.ComponentModel
Imports SDC = System.Diagnostics.CodeAnalysis
Imports SW = System.Windows.Forms
Imports SX = System.Xml
Imports SXS = System.Xml.Serialization
Imports SR = System.Runtime
Imports SRS = System.Runtime.Serialization
Imports SRSF = System.Runtime.Serialization.Formatters

Namespace Coordination
Partial Public Class Data

#Region "gNotice Class"

  ' Partial Class for Graphical Satellite Notifications
  Partial Public Class gNoticeData
    Implements gUpdateView, SRS.ISerializable, ICloneable

#Region "Methods"

    ''' <summary>
    ''' Creates a list of report variables associated with this coordination notice.
    ''' </summary>
    Public Function ReportVariables(Optional ByVal preFix As String = "") As Dictionary(Of String, String)
      ' Keys are the given prefix plus a fixed tag, so a caller merging several notices can keep
      ' them apart with different prefixes. Dictionary.Add throws on a repeated key, which cannot
      ' happen within one call because every tag is distinct.
      Dim vars As New Dictionary(Of String, String)

      If showNoticeID Then vars.Add(preFix & "NOTICEID", NoticeID)
      If showAdmin Then vars.Add(preFix & "ADMIN", Admin)
      If showNetworkOrganisation Then vars.Add(preFix & "NETORG", NetworkOrganisation)
      ' The combined key is added only when both parts are shown; if either flag is off,
      ' ADMINNETORG is absent even though the other part may be present.
      If showAdmin And showNetworkOrganisation Then
        vars.Add(preFix & "ADMINNETORG", IFIC_Processing.CommonRoutines.AdminNetworkOrg_Combine(Admin, NetworkOrganisation))
      End If
      ' Enum values go through their TypeDescriptor converter, so the report gets the same text
      ' the property grid would show, not the raw number.
      If showNoticeType Then vars.Add(preFix & "NOTICETYPE", SC.TypeDescriptor.GetConverter(NoticeType).ConvertToString(NoticeType))
      If showSatelliteNetworkName Then vars.Add(preFix & "NETWORKNAME", SatelliteNetworkName)
      If showNotificationReason Then vars.Add(preFix & "NTFRSN", SC.TypeDescriptor.GetConverter(NotificationReason).ConvertToString(NotificationReason))
      If showPlanID Then vars.Add(preFix & "PLANID", SC.TypeDescriptor.GetConverter(PlanID).ConvertToString(PlanID))

      ' Only Geo gets orbital fields here; Geo_MOD matches no case and so adds neither orbital nor
      ' earth-station variables.
      Select Case NoticeType
        Case FilingData.NoticeData.typNoticeType.Geo
          If showOrbitalPosition Then vars.Add(preFix & "ORBPOS", OrbitalPosition)
          If showLongitudinalToleranceEast Then vars.Add(preFix & "LONGTOLEAST", LongitudinalToleranceEast)
          If showLongitudinalToleranceWest Then vars.Add(preFix & "LONGTOLWEST", LongitudinalToleranceWest)

        Case FilingData.NoticeData.typNoticeType.NonGeo, FilingData.NoticeData.typNoticeType.NonGeo_RSL, FilingData.NoticeData.typNoticeType.NonGeo_MOD
          If showEarthStationName Then vars.Add(preFix & "ESNAME", EarthStationName)
          ' The location is reported through StringPoint.ToString; for example Longitude "12.5"
          ' with an empty Latitude gives "12.5 deg E, 0 deg N".
          If showEarthStationLocation Then vars.Add(preFix & "ESLOCATION", EarthStationLocation.ToString)

      End Select

      Return vars
    End Function

    ''' <summary>
    ''' Performs a standard deep copy of this class.
    ''' </summary>
    Public Function Clone() As gNoticeData
      ' Value, default, parsed value and show flag are all copied, so the clone reports,
      ' serializes and shows the same properties as the source. Handlers attached to this
      ' instance's events are not carried over to the new object.
      Return New gNoticeData With { _
        .NoticeID = NoticeID, .NoticeID_Value = NoticeID_Value, .NoticeID_Default = NoticeID_Default, .showNoticeID = showNoticeID, _
        .Admin = Admin, .Admin_Default = Admin_Default, .showAdmin = showAdmin, _
        .NetworkOrganisation = NetworkOrganisation, .NetworkOrganisation_Default = NetworkOrganisation_Default, .showNetworkOrganisation = showNetworkOrganisation, _
        .NoticeType = NoticeType, .NoticeType_Default = NoticeType_Default, .showNoticeType = showNoticeType, _
        .EarthStationName = EarthStationName, .EarthStationName_Default = EarthStationName_Default, .showEarthStationName = showEarthStationName, _
        .SatelliteNetworkName = SatelliteNetworkName, .SatelliteNetworkName_Default = SatelliteNetworkName_Default, .showSatelliteNetworkName = showSatelliteNetworkName, _
        .NotificationReason = NotificationReason, .NotificationReason_Default = NotificationReason_Default, .showNotificationReason = showNotificationReason, _
        .OrbitalPosition = OrbitalPosition, .OrbitalPosition_Default = OrbitalPosition_Default, .OrbitalPosition_Value = OrbitalPosition_Value, .showOrbitalPosition = showOrbitalPosition, _
        .EarthStationLocation = EarthStationLocation, .EarthStationLocation_Default = EarthStationLocation_Default, .EarthStationLocation_Value = EarthStationLocation_Value, .showEarthStationLocation = showEarthStationLocation, _
        .LongitudinalToleranceEast = LongitudinalToleranceEast, .LongitudinalToleranceEast_Default = LongitudinalToleranceEast_Default, .LongitudinalToleranceEast_Value = LongitudinalToleranceEast_Value, .showLongitudinalToleranceEast = showLongitudinalToleranceEast, _
        .LongitudinalToleranceWest = LongitudinalToleranceWest, .LongitudinalToleranceWest_Default = LongitudinalToleranceWest_Default, .LongitudinalToleranceWest_Value = LongitudinalToleranceWest_Value, .showLongitudinalToleranceWest = showLongitudinalToleranceWest, _
        .PlanID = PlanID, .PlanID_Default = PlanID_Default, .showPlanID = showPlanID _
        }
    End Function

    ''' <summary>
    ''' Explicit implementation of the ICloneable Interface.
    ''' </summary>
    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
      ' Routes the untyped interface call to the typed Clone, so both return the same kind of
      ' copy.
      Return Clone()
    End Function

#End Region

#Region "Navigation"

    ''' <summary>
    ''' Create a TreeView node for this notice
    ''' </summary>
    ''' <returns>TreeView Node for this notice</returns>
    Public Function ToNode() As SW.TreeNode
      ' Tag holds the notice itself, so code that handles a selected node can get back to the data
      ' without a lookup.
      Dim node As New SW.TreeNode(Me.ToString)
      node.Tag = Me

      ' IsEarthStation throws for a notice type outside its five known values, so building a node
      ' fails for such a notice.
      If Me.IsEarthStation Then
        node.ImageKey = "ES"
        node.SelectedImageKey = "ES"

      Else
        node.ImageKey = "SAT"
        node.SelectedImageKey = "SAT"

      End If

      Return node
    End Function

    ''' <summary>
    ''' Set the properties of a TreeView node.
    ''' </summary>
    ''' <param name="node">Node that needs to be updated</param>
    Public Sub UpdateNode(ByVal node As SW.TreeNode)
      ' Only the text and tag are refreshed; the image keys stay as ToNode set them, even if
      ' NoticeType has changed since.
      node.Text = Me.ToString
      node.Tag = Me
    End Sub

#End Region

    ''' <summary>
    ''' Raises MoveOrbitalPositionRoutine with the given arguments; a derived class can override
    ''' this to act before or instead of raising. Handlers can report back through e.blnFailed.
    ''' </summary>
    Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As MoveEventArgs)
      RaiseEvent MoveOrbitalPositionRoutine(Me, e)
    End Sub

#Region "Browsable"

    ''' <summary>
    ''' Pushes each show flag into the grid's browsable state through
    ''' CommonRoutines.PropertyBrowsable. It has to run again whenever a flag or NoticeType changes,
    ''' because the type decides which group of properties is forced hidden.
    ''' </summary>
    Private Sub UpdateView() Implements gUpdateView.UpdateView
      CommonRoutines.PropertyBrowsable(Me, "NoticeID", showNoticeID)
      CommonRoutines.PropertyBrowsable(Me, "Admin", showAdmin)
      CommonRoutines.PropertyBrowsable(Me, "NetworkOrganisation", showNetworkOrganisation)
      CommonRoutines.PropertyBrowsable(Me, "NoticeType", showNoticeType)
      CommonRoutines.PropertyBrowsable(Me, "SatelliteNetworkName", showSatelliteNetworkName)
      CommonRoutines.PropertyBrowsable(Me, "NotificationReason", showNotificationReason)
      CommonRoutines.PropertyBrowsable(Me, "PlanID", showPlanID)

      Select Case Me.NoticeType
          Case FilingData.NoticeData.typNoticeType.Geo
            CommonRoutines.PropertyBrowsable(Me, "OrbitalPosition", showOrbitalPosition)
            CommonRoutines.PropertyBrowsable(Me, "LongitudinalToleranceEast", showLongitudinalToleranceEast)
            CommonRoutines.PropertyBrowsable(Me, "LongitudinalToleranceWest", showLongitudinalToleranceWest)

          Case FilingData.NoticeData.typNoticeType.NonGeo, FilingData.NoticeData.typNoticeType.NonGeo_RSL, FilingData.NoticeData.typNoticeType.NonGeo_MOD
            CommonRoutines.PropertyBrowsable(Me, "OrbitalPosition", False)
            CommonRoutines.PropertyBrowsable(Me, "LongitudinalToleranceEast", False)
            CommonRoutines.PropertyBrowsable(Me, "LongitudinalToleranceWest", False)

      End Select

      ' This block runs after the Select, so for earth station types it overrides the tolerance
      ' visibility set above. Geo_MOD matches no case in the Select, so OrbitalPosition keeps
      ' whatever browsable state it had before.
      If IsEarthStation() Then
        CommonRoutines.PropertyBrowsable(Me, "EarthStationName", showEarthStationName)
        CommonRoutines.PropertyBrowsable(Me, "EarthStationLocation", showEarthStationLocation)
        CommonRoutines.PropertyBrowsable(Me, "LongitudinalToleranceEast", False)
        CommonRoutines.PropertyBrowsable(Me, "LongitudinalToleranceWest", False)

      Else
        CommonRoutines.PropertyBrowsable(Me, "EarthStationName", False)
        CommonRoutines.PropertyBrowsable(Me, "EarthStationLocation", False)

      End If
    End Sub

    ''' <summary>
    ''' Sorts the five known notice types into earth station (the NonGeo variants) or satellite (the
    ''' Geo variants). Any other value throws rather than picking a default, so every caller is
    ''' limited to these five.
    ''' </summary>
    Private Function IsEarthStation() As Boolean
      Dim blnIsEarthStation As Boolean

      Select Case NoticeType
        Case FilingData.NoticeData.typNoticeType.Geo, FilingData.NoticeData.typNoticeType.Geo_MOD
          blnIsEarthStation = False

        Case FilingData.NoticeData.typNoticeType.NonGeo
          blnIsEarthStation = True

        Case FilingData.NoticeData.typNoticeType.NonGeo_MOD
          blnIsEarthStation = True

        Case FilingData.NoticeData.typNoticeType.NonGeo_RSL
          blnIsEarthStation = True

        Case Else
          Throw New Exception("Unknown notice type")

      End Select

      Return blnIsEarthStation
    End Function

#End Region

#Region "ISeralizable Members"

    ''' <summary>
    ''' Deserialization constructor. Each field is read under the same key GetObjectData wrote it
    ''' with, a number for the value and the number plus "d" for its default. A key that is missing
    ''' from the stream makes GetValue throw.
    ''' </summary>
    Protected Sub New(ByVal info As SRS.SerializationInfo, ByVal context As SRS.StreamingContext)
      NoticeID_Value = DirectCast(info.GetValue("1", GetType(System.Nullable(Of Integer))), System.Nullable(Of Integer))
      NoticeID_Default = DirectCast(info.GetValue("1d", GetType(System.Nullable(Of Integer))), System.Nullable(Of Integer))
      ' Only the numeric value is stored, so the display string is rebuilt from it. A Nullable
      ' with no value gives an empty string.
      NoticeID = NoticeID_Value.ToString

      Admin = DirectCast(info.GetValue("2", GetType(String)), String)
      Admin_Default = DirectCast(info.GetValue("2d", GetType(String)), String)
      NetworkOrganisation = DirectCast(info.GetValue("3", GetType(String)), String)
      NetworkOrganisation_Default = DirectCast(info.GetValue("3d", GetType(String)), String)
      ' Enums travel as Byte and are cast back to their enum types here.
      NoticeType = DirectCast(info.GetValue("4", GetType(Byte)), FilingData.NoticeData.typNoticeType)
      NoticeType_Default = DirectCast(info.GetValue("4d", GetType(Byte)), FilingData.NoticeData.typNoticeType)
      EarthStationName = DirectCast(info.GetValue("5", GetType(String)), String)
      EarthStationName_Default = DirectCast(info.GetValue("5d", GetType(String)), String)
      SatelliteNetworkName = DirectCast(info.GetValue("6", GetType(String)), String)
      SatelliteNetworkName_Default = DirectCast(info.GetValue("6d", GetType(String)), String)
      NotificationReason = DirectCast(info.GetValue("7", GetType(Byte)), FilingData.NoticeData.typNotificationReason)
      NotificationReason_Default = DirectCast(info.GetValue("7d", GetType(Byte)), FilingData.NoticeData.typNotificationReason)

      OrbitalPosition_Value = DirectCast(info.GetValue("8", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
      OrbitalPosition_Default = DirectCast(info.GetValue("8d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
      OrbitalPosition = OrbitalPosition_Value.ToString

      EarthStationLocation_Value = DirectCast(info.GetValue("9", GetType(System.Nullable(Of System.Drawing.PointF))), System.Nullable(Of System.Drawing.PointF))
      EarthStationLocation_Default = DirectCast(info.GetValue("9d", GetType(System.Nullable(Of System.Drawing.PointF))), System.Nullable(Of System.Drawing.PointF))
      ' The location is stored as a nullable PointF and its string form is rebuilt. With no value,
      ' both coordinates become empty strings.
      EarthStationLocation = New StringPoint(EarthStationLocation_Value)

      LongitudinalToleranceEast_Value = DirectCast(info.GetValue("10", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
      LongitudinalToleranceEast_Default = DirectCast(info.GetValue("10d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
      LongitudinalToleranceEast = LongitudinalToleranceEast_Value.ToString

      LongitudinalToleranceWest_Value = DirectCast(info.GetValue("11", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
      LongitudinalToleranceWest_Default = DirectCast(info.GetValue("11d", GetType(System.Nullable(Of Single))), System.Nullable(Of Single))
      LongitudinalToleranceWest = LongitudinalToleranceWest_Value.ToString

      PlanID = DirectCast(info.GetValue("12", GetType(Byte)), FilingData.NoticeData.typPlanID)
      PlanID_Default = DirectCast(info.GetValue("12d", GetType(Byte)), FilingData.NoticeData.typPlanID)
    End Sub

    ''' <summary>
    ''' The show flags and display strings are not written, so they are not restored from the
    ''' stream. Adding a field means adding a new numbered key here and in the constructor above.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal info As SRS.SerializationInfo, ByVal context As SRS.StreamingContext) Implements SRS.ISerializable.GetObjectData
      info.AddValue("1", NoticeID_Value)
      info.AddValue("1d", NoticeID_Default)
      info.AddValue("2", Admin)
      info.AddValue("2d", Admin_Default)
      info.AddValue("3", NetworkOrganisation)
      info.AddValue("3d", NetworkOrganisation_Default)
      ' CByte throws OverflowException for any enum value outside 0 to 255, so every value of
      ' these enums must fit in a byte to be serialized.
      info.AddValue("4", CByte(NoticeType))
      info.AddValue("4d", CByte(NoticeType_Default))
      info.AddValue("5", EarthStationName)
      info.AddValue("5d", EarthStationName_Default)
      info.AddValue("6", SatelliteNetworkName)
      info.AddValue("6d", SatelliteNetworkName_Default)
      info.AddValue("7", CByte(NotificationReason))
      info.AddValue("7d", CByte(NotificationReason_Default))
      info.AddValue("8", OrbitalPosition_Value)
      info.AddValue("8d", OrbitalPosition_Default)
      info.AddValue("9", EarthStationLocation_Value)
      info.AddValue("9d", EarthStationLocation_Default)
      info.AddValue("10", LongitudinalToleranceEast_Value)
      info.AddValue("10d", LongitudinalToleranceEast_Default)
      info.AddValue("11", LongitudinalToleranceWest_Value)
      info.AddValue("11d", LongitudinalToleranceWest_Default)
      info.AddValue("12", CByte(PlanID))
      info.AddValue("12d", CByte(PlanID_Default))
    End Sub

#End Region

#Region "EventArgs"

    ''' <summary>
    ''' Carries the new and old orbital positions to MoveOrbitalPositionRoutine handlers. The old
    ''' one is a string, so it can be empty when no position was set.
    ''' </summary>
    <Serializable()>
    Public Class MoveEventArgs
      Inherits EventArgs

      Private _newSatPos As Single
      Public Property newSatPos() As Single
        Set(ByVal Value As Single)
          _newSatPos = Value
        End Set
        Get
          Return _newSatPos
        End Get
      End Property

      Private _oldSatPos As String
      Public Property oldSatPos() As String
        Set(ByVal Value As String)
          _oldSatPos = Value
        End Set
        Get
          Return _oldSatPos
        End Get
      End Property

      ''' <summary>
      ''' Not set by the constructor, so it starts False; a handler sets it to tell the raiser that
      ''' the move did not succeed.
      ''' </summary>
      Private _blnFailed As Boolean
      Public Property blnFailed() As Boolean
        Set(ByVal Value As Boolean)
          _blnFailed = Value
        End Set
        Get
          Return _blnFailed
        End Get
      End Property

      Public Sub New(ByVal _newSatPos As Single, ByVal _oldSatPos As String)
        Me.newSatPos = _newSatPos
        Me.oldSatPos = _oldSatPos
      End Sub

    End Class

#End Region

#Region "Converters"

    ''' <summary>
    ''' Gives the Admin property a drop-down of administration names from the reference database.
    ''' The list is not exclusive, so the grid still accepts typed values that are not in it.
    ''' </summary>
    Private Class AdminConverter
      Inherits SC.StringConverter

      Public Sub New()

      End Sub

      Public Overrides Function GetStandardValues(ByVal context As SC.ITypeDescriptorContext) As SC.TypeConverter.StandardValuesCollection
        Dim values As SC.TypeConverter.StandardValuesCollection

        ' The admin list is built only when the grid is editing a gNoticeData; for any other
        ' instance the base StringConverter values are used.
        If TypeOf context.Instance Is gNoticeData Then
          ' The list is rebuilt on each call, so it follows the reference table's current rows.
          Dim admins As List(Of String) = RetrieveAdminInformation()
          values = New SC.TypeConverter.StandardValuesCollection(admins)
        Else
          values = MyBase.GetStandardValues(context)
        End If

        Return values
      End Function

      Public Overrides Function GetStandardValuesExclusive(ByVal context As SC.ITypeDescriptorContext) As Boolean
        Return False
      End Function

      Public Overrides Function GetStandardValuesSupported(ByVal context As SC.ITypeDescriptorContext) As Boolean
        Return True
      End Function

      ''' <summary>
      ''' Wraps each row of the admin reference table in AdminInformation and collects its Name. The
      ''' list is sorted for display, and duplicate names are kept.
      ''' </summary>
      Private Function RetrieveAdminInformation() As List(Of String)
        Dim admins As New List(Of String)

        For Each row As DataRow In Main.ITU_REFDB_ADM.DT.Rows
          Dim admin As New IFIC_Processing.AdminInformation(row)
          admins.Add(admin.Name)
        Next

        admins.Sort()
        Return admins
      End Function

    End Class

#End Region

#Region "StringPoint"

    ''' <summary>
    ''' Holds a coordinate pair as two strings so the grid can show blank or partly entered
    ''' positions that a PointF cannot hold.
    ''' </summary>
    <Serializable()>
    Public Class StringPoint

      Private _Longitude As String
      Private _Latitude As String

      <SC.DisplayName("Longitude")>
      <SC.Description("Longitude (deg E).")>
      Public Property Longitude() As String
        Set(ByVal Value As String)
          _Longitude = Value
        End Set
        Get
          Return _Longitude
        End Get
      End Property

      <SC.DisplayName("Latitude")>
      <SC.Description("Latitude (deg N).")>
      Public Property Latitude() As String
        Set(ByVal Value As String)
          _Latitude = Value
        End Set
        Get
          Return _Latitude
        End Get
      End Property

      ''' <summary>
      ''' With no value, both parts are empty strings, which ToString then shows as a blank position
      ''' rather than 0, 0.
      ''' </summary>
      Public Sub New(ByVal obj As System.Nullable(Of System.Drawing.PointF))
        If obj.HasValue Then
          Longitude = obj.Value.X.ToString
          Latitude = obj.Value.Y.ToString
        Else
          Longitude = ""
          Latitude = ""
        End If
      End Sub

      Public Overrides Function ToString() As String
        Dim strResult As String
        Dim strLongitude As String = _Longitude
        Dim strLatitude As String = _Latitude

        ' In VB a Nothing string compares equal to "", so unset and empty parts are handled alike
        ' here.
        If strLongitude = "" AndAlso strLatitude = "" Then
          strResult = ""
        Else
          ' Once either part is present, the missing one is shown as 0; Longitude "" with Latitude
          ' "45" gives "0 deg E, 45 deg N".
          If strLongitude = "" Then strLongitude = "0"
          If strLatitude = "" Then strLatitude = "0"
          strResult = strLongitude & " deg E, " & strLatitude & " deg N"
        End If

        Return strResult
      End Function

      ''' <summary>
      ''' Two StringPoints are equal when both strings match exactly, so "10" and "10.0" count as
      ''' different. Any other kind of object falls back to reference equality.
      ''' </summary>
      Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim blnEqual As Boolean

        If TypeOf obj Is StringPoint Then
          Dim pt As StringPoint = DirectCast(obj, StringPoint)
          blnEqual = pt.Longitude = Longitude AndAlso pt.Latitude = Latitude
        Else
          blnEqual = MyBase.Equals(obj)
        End If

        Return blnEqual
      End Function

    End Class

#End Region

  End Class

#End Region

#Region "gBeamData Class"

  ' Partial Class for Graphical Beam Data
  <Serializable>
  Partial Public Class gBeamData
    Implements gUpdateView, SRS.ISerializable, ICloneable

  ''' <summary>
  ''' Not serialized, so handlers attached to this event are not carried through serialization.
  ''' </summary>
  <NonSerialized()>
  Public Event RequestNoticeData As EventHandler(Of RequestNoticeEventArgs)

  ''' <summary>
  ''' Holds the last cBeamData built by ToBeamData; it is not serialized and stays Nothing until
  ''' that method runs.
  ''' </summary>
  <NonSerialized()>
  Public cData As Object

#Region "BeamData"

    <SC.DisplayName("Direction"), SC.ReadOnly(False), SC.Browsable(True)>
    <SC.Description("Emission direction of beam.")>
    Public Property Direction As FilingData.BeamData.typEmissionDirection
      Set(ByVal Value As FilingData.BeamData.typEmissionDirection)
        _Direction = Value
      End Set
      Get
        Return _Direction
      End Get
    End Property
    Private _Direction As FilingData.BeamData.typEmissionDirection
    ''' <summary>
    ''' Show flag for Direction; it starts True, so the property is visible until something clears
    ''' it.
    ''' </summary>
    Public showDirection As Boolean = True
    Private Direction_Default As FilingData.BeamData.typEmissionDirection

    ''' <summary>
    ''' Returns True when the current direction equals the default recorded by SetDirection.
    ''' </summary>
    Private Function ShouldSerializeDirection() As Boolean
      Return Me.Direction = Me.Direction_Default
    End Function
    Private Sub ResetDirection()
      Me.Direction = Me.Direction_Default
    End Sub

    ''' <summary>
    ''' Accepts only a value that is already the emission-direction enum. Anything else shows a
    ''' warning and returns False, so the caller can reject the edit.
    ''' </summary>
    Private Function ValidateUpdateDirection(ByVal objValue As Object) As Boolean
      If TypeOf objValue Is FilingData.BeamData.typEmissionDirection Then
        Return True
      End If

      Main.MessageBox(Nothing, "Coordination.Data.gBeamData.ValidateUpdateDirection.InvalidFormat", _
                 "Invalid Format", frmMessage.enumMessage.typExclamation, "Beam Direction is of an incorrect format.", _
                 frmMessage.enumButton.Button1, "OK", "", "", "", False)
      Return False
    End Function
    ''' <summary>
    ''' Sets both current value and default, so a freshly loaded beam starts out unchanged from its
    ''' baseline and Reset returns to this value.
    ''' </summary>
    Private Sub SetDirection(ByVal objValue As FilingData.BeamData.typEmissionDirection)
      Me.Direction = objValue
      Me.Direction_Default = objValue
    End Sub
    Private Function GetDirection() As FilingData.BeamData.typEmissionDirection
      Return Me.Direction
    End Function

    <SC.DisplayName("Beam Name"), SC.ReadOnly(False), SC.Browsable(True)>
    <SC.Description("Name of the beam.")>
    Public Property BeamName As String
      Set(ByVal Value As String)
        _BeamName = Value
      End Set
      Get
        Return _BeamName
      End Get
    End Property
    Private _BeamName As String
    Public showBeamName As Boolean = True
    Private BeamName_Default As String

    Private Function ShouldSerializeBeamName() As Boolean
      Return Me.BeamName = Me.BeamName_Default
    End Function
    Private Sub ResetBeamName()
      Me.BeamName = Me.BeamName_Default
    End Sub

    ''' <summary>
    ''' Any beam name is accepted, including Nothing or an empty string.
    ''' </summary>
    Private Function ValidateUpdateBeamName(ByVal objValue As Object) As Boolean
      Return True
    End Function
    Private Sub SetBeamName(ByVal objValue As String)
      Me.BeamName = objValue
      Me.BeamName_Default = objValue
    End Sub
    Private Function GetBeamName() As String
      Return Me.BeamName
    End Function

    <SC.DisplayName("Gain*"), SC.ReadOnly(False), SC.Browsable(True)>
    <SC.Description("Beam gain (dBi).")>
    Public Property Gain As String
      Set(ByVal Value As String)
        _Gain = Value
      End Set
      Get
        Return _Gain
      End Get
    End Property
    ''' <summary>
    ''' Gain is held three ways: the text the user typed (Gain), an optional maths expression
    ''' (Gain_Maths), and the parsed number (Gain_Value) that GetGain returns.
    ''' </summary>
    Private _Gain As String
    Public showGain As Boolean = True
    Private Gain_Default As System.Nullable(Of Single)

    ''' <summary>
    ''' Maths expression used to calculate the Gain
    ''' </summary>
    Private Gain_Maths As String
    ''' <summary>
    ''' Gain of the beam (in dBi).
    ''' </summary>
    Public Gain_Value As System.Nullable(Of Single)

    ''' <summary>
    ''' Nullable.Equals counts two empty values as equal, so a beam whose gain was never set and has
    ''' no default returns True.
    ''' </summary>
    Private Function ShouldSerializeGain() As Boolean
      Return Me.Gain_Value.Equals(Me.Gain_Default)
    End Function
    Private Sub ResetGain()
      ' An empty default gives an empty display string, and clearing Gain_Maths drops any
      ' expression entered before.
      Me.Gain = Me.Gain_Default.ToString
      Me.Gain_Maths = ""
      Me.Gain_Value = Me.Gain_Default
    End Sub

    ''' <summary>
    ''' Checks the edited gain and, when it is valid, updates Gain_Value and Gain_Maths. The display
    ''' text itself is not changed here.
    ''' </summary>
    Private Function ValidateUpdateGain(ByVal objValue As Object) As Boolean
      ' Blank input is valid and clears the gain, leaving Gain_Value with no value.
      If objValue Is Nothing OrElse objValue.ToString = "" Then
        Me.Gain_Maths = ""
        Me.Gain_Value = Nothing
      Else

        Dim strMath As String = objValue.ToString

        ' Input that CommonRoutines recognizes as an expression is evaluated, and the expression
        ' is kept so it can be shown again. The Double result is narrowed to Single.
        If CommonRoutines.IsMathsExpression(strMath) Then
          Dim dblAns As System.Nullable(Of Double) = CommonRoutines.MathsParse(strMath)

          If dblAns Is Nothing Then
            Main.MessageBox(Nothing, "Coordination.Data.gBeamData.ValidateUpdateGain.UnableToParse", _
                       "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Beam Gain.", _
                       frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return False
          End If

          Me.Gain_Maths = strMath
          Me.Gain_Value = CSng(dblAns.Value)

        Else
          Dim ans As Single
          ' Plain input is parsed with the current culture's number format; for example "3.5" sets
          ' Gain_Value to 3.5 and clears Gain_Maths.
          If Single.TryParse(strMath, ans) Then
            Me.Gain_Maths = ""
            Me.Gain_Value = ans
          Else
            Main.MessageBox(Nothing, "Coordination.Data.gBeamData.ValidateUpdateGain.InvalidFormat", _
                       "Invalid Format", frmMessage.enumMessage.typExclamation, "Beam Gain must be a numeric value.", _
                       frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return False
          End If
        End If
      End If

      Return True
    End Function
    ''' <summary>
    ''' Loading a gain resets all four related fields, so no earlier expression stays attached to
    ''' the new value.
    ''' </summary>
    Private Sub SetGain(ByVal objValue As System.Nullable(Of Single))
      Me.Gain = objValue.ToString
      Me.Gain_Default = objValue
      Me.Gain_Value = objValue
      Me.Gain_Maths = ""
    End Sub
    Private Function GetGain() As System.Nullable(Of Single)
      Return Me.Gain_Value
    End Function

    <SC.DisplayName("Steerable"), SC.ReadOnly(False), SC.Browsable(True)>
    <SC.Description("Flag indicating whether the beam is steerable.")>
    Public Property IsSteerable As Boolean
      Set(ByVal Value As Boolean)
        _IsSteerable = Value
      End Set
      Get
        Return _IsSteerable
      End Get
    End Property
    Private _IsSteerable As Boolean
    Public showIsSteerable As Boolean = True
    Private IsSteerable_Default As Boolean

    Private Function ShouldSerializeIsSteerable() As Boolean
      Return Me.IsSteerable = Me.IsSteerable_Default
    End Function
    Private Sub ResetIsSteerable()
      Me.IsSteerable = Me.IsSteerable_Default
    End Sub

    Private Function ValidateUpdateIsSteerable(ByVal objValue As Object) As Boolean
      Return True
    End Function
    Private Sub SetIsSteerable(ByVal objValue As Boolean)
      Me.IsSteerable = objValue
      Me.IsSteerable_Default = objValue
    End Sub
    Private Function GetIsSteerable() As Boolean
      Return Me.IsSteerable
    End Function

    <SC.DisplayName("Diagram Data"), SC.ReadOnly(False), SC.Browsable(True)>
    <SC.Description("Space station antenna gain contour, service area and AG/GSO data.")>
    <SC.Editor(GetType(DiagramData_SpaceStationEditor), GetType(SDD.UITypeEditor))>
    <SC.TypeConverter(GetType(DiagramData_SpaceStationConverter))>
    Public Property Diagrams As Diagrams_SpaceStation
      Set(ByVal Value As Diagrams_SpaceStation)
        _Diagrams = Value
      End Set
      Get
        Return _Diagrams
      End Get
    End Property
    Private _Diagrams As Diagrams_SpaceStation
    Public showDiagrams As Boolean = True
    Private Diagrams_Default As Diagrams_SpaceStation

    ''' <summary>
    ''' Both Nothing counts as matching and exactly one Nothing as differing; otherwise
    ''' Diagrams_SpaceStation.Equals decides.
    ''' </summary>
    Private Function ShouldSerializeDiagrams() As Boolean
      If Me.Diagrams Is Nothing Then
        If Me.Diagrams_Default Is Nothing Then
          Return True
        Else
          Return False
        End If
      Else
        If Me.Diagrams_Default Is Nothing Then
          Return False
        Else
          Return Me.Diagrams.Equals(Me.Diagrams_Default)
        End If
      End If
    End Function
    ''' <summary>
    ''' The default is cloned, not assigned, so later edits to Diagrams leave the stored default as
    ''' it is.
    ''' </summary>
    Public Sub ResetDiagrams()
      If Me.Diagrams_Default Is Nothing Then
        Me.Diagrams = Nothing
      Else
        Me.Diagrams = Me.Diagrams_Default.Clone
      End If
    End Sub

    Private Function ValidateUpdateDiagrams(ByVal objValue As Object) As Boolean
      If TypeOf objValue Is Diagrams_SpaceStation Then
        Return True
      End If

      Main.MessageBox(Nothing, "Coordination.Data.gBeamData.ValidateUpdateDiagrams.InvalidFormat", _
                 "Invalid Format", frmMessage.enumMessage.typExclamation, "Diagrams are of an incorrect format.", _
                 frmMessage.enumButton.Button1, "OK", "", "", "", False)
      Return False
    End Function
    ''' <summary>
    ''' Current value and default get separate clones, so editing one never changes the other or the
    ''' caller's object.
    ''' </summary>
    Private Sub SetDiagrams(ByVal objValue As Diagrams_SpaceStation)
      If objValue Is Nothing Then
        Me.Diagrams = Nothing
      Else
        Me.Diagrams = objValue.Clone
      End If

      If objValue Is Nothing Then
        Me.Diagrams_Default = Nothing
      Else
        Me.Diagrams_Default = objValue.Clone
      End If
    End Sub
    Private Function GetDiagrams() As Diagrams_SpaceStation
      Return Me.Diagrams
    End Function

#End Region

#Region "gBeamData"

    ''' <summary>
    ''' A beam built this way keeps all fields at type defaults, with every show flag True.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads each field through its Set method, so the loaded values also become the defaults. A
    ''' Nothing argument leaves the beam as the parameterless constructor would.
    ''' </summary>
    Public Sub New(ByVal _data As cBeamData)
      If _data IsNot Nothing Then
        With _data
          Me.SetDirection(.Direction)
          Me.SetBeamName(.Name)
          Me.SetGain(.Gain)
          Me.SetIsSteerable(.IsSteerable)
          Me.SetDiagrams(.Diagrams)
        End With
      End If
    End Sub

    ''' <summary>
    ''' Builds a new cBeamData from the current values, not the defaults. Diagrams is the same
    ''' instance held here, so later edits to one show in the other. The result is also kept in
    ''' cData.
    ''' </summary>
    Public Function ToBeamData() As cBeamData
      Dim bData As New cBeamData
      bData.Direction = Me.GetDirection
      bData.Name = Me.GetBeamName
      bData.Gain = Me.GetGain
      bData.IsSteerable = Me.GetIsSteerable
      bData.Diagrams = Me.GetDiagrams
      cData = bData
      Return bData
    End Function

#End Region

  End Class

#End Region

End Class

End Namespace
