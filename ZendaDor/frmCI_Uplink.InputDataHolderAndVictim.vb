' Holds the victim and interferer inputs for an uplink C/I analysis, and builds the map objects
' drawn for each side: service area, test points and earth station location, plus a contour for
' the victim only. A holder is either built with defaults at longitude 0 or filled from a
' ResultUplink, whose parent chains supply each side's orbital position, antenna and service area.
' ToVData and ToIData turn the editable data into a linked notice, beam, group, emission and earth
' station tree. gInputDataVictim exposes victim parameters to a property grid, storing numeric
' inputs as text alongside a parsed value and any maths expression.
Imports ZendaDor.Coordination
Imports CommonRoutines = ZendaDor.Coordination.Data.CommonRoutines
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.CI
Imports ZendaDor.BeamDataObjects

Partial Public Class frmCI_Uplink

    Inherits frmDock
    Implements frmDockInterface

#Region "Public Structures"

    Partial Public Class InputDataHolder : Implements ICloneable, IDisposable

#Region "Variable Declarations"

        ''' <summary>
        ''' Starts as True for a new holder; the ResultUplink constructor overwrites it with the
        ''' result's setting, and Clone copies it across unconditionally.
        ''' </summary>
        Public AssumptionUseESInterpolation As Boolean = True

#End Region

#Region "Initialisation and Disposal"

        ''' <summary>
        ''' Builds a holder with placeholder data. Every map object sits at longitude 0 and point
        ''' (0, 0), and the test point lists start from an empty cGroupData.
        ''' </summary>
        Public Sub New()

            ' One longitude is passed to every victim map object, so their positions stay
            ' consistent. The interferer uses its own ilon below.
            Dim lon As Single = 0.0

            vData = New gInputDataVictim

            ' Only the victim side gets a contour object. The interferer has service area, test
            ' points and an earth station but no contour.
            vCO = New bContourData(New Antenna_SpaceStation.Simple(lon, 0.0, True), lon, True)

            ' "SA" and "1" are the same placeholder name and number that the ResultUplink
            ' constructor uses when no service area can be found.
            vSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(lon, "SA", "1", True), lon, "SA", "1", True)
            vTP = New bEarthStationList("Victim Test Points", New cGroupData, lon)
            vES = New bEarthStationData("Victim ES Location", New PointF(lon, 0.0), bEarthStationData.typES.Specific, lon)
            ' The _v and _i image resources keep the victim and interferer earth station markers
            ' visually distinct.
            vES.Image = My.Resources.es_antenna_v
            vES.SelectedImage = My.Resources.es_antenna_large_v

            Dim ilon As Single = 0.0

            iData = New gInputDataInterferer

            iSA = New bServiceAreaData(New ServiceArea_SpaceStation.Simple(ilon, "SA", "1", True), ilon, "SA", "1", True)
            iTP = New bEarthStationList("Interferer Test Points", New cGroupData, ilon)
            iES = New bEarthStationData("Interferer ES Location", New PointF(ilon, 0.0), bEarthStationData.typES.Specific, ilon)
            iES.Image = My.Resources.es_antenna_i
            iES.SelectedImage = My.Resources.es_antenna_large_i

            ' All three overlap ranges start as 3400 to 4200 MHz until real data replaces them.
            assData = New AssignmentOverlapData(New Frequency("3400", "4200", Frequency.enumType.MHz),
                                                New Frequency("3400", "4200", Frequency.enumType.MHz),
                                                New Frequency("3400", "4200", Frequency.enumType.MHz))

            ' Nothing here means no constraints are set. Clone copies constraints only when they
            ' are present.
            objConstraints = Nothing

        End Sub

        ''' <summary>
        ''' Rebuilds the inputs from a finished uplink result. Each side's longitude, antenna and
        ''' service area are read by walking up the parent chain of that side's source object.
        ''' </summary>
        Public Sub New(ByVal obj As Coordination.CI.ResultUplink)

            vData = New gInputDataVictim(obj)

            ' Three Parent steps up from the victim earth station reach the object holding the
            ' orbital position. Two steps up reach the Diagrams used for the contour antenna and
            ' the service area lookup.
            Dim vlon As Single = obj.vES.Parent.Parent.Parent.OrbitalPosition.Value
            Dim vCOant As Antenna_SpaceStation.interfaceSpaceStationAntenna = obj.vES.Parent.Parent.Diagrams.antennaCO
            vCO = New bContourData(vCOant, vlon, True)

            Dim vSAant As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            ' There are three cases. With no SANumber, or an SANumber that FindSA cannot resolve,
            ' a service area is built with a Nothing antenna and the "SA"/"1" placeholders. Only a
            ' resolved diagram supplies its own name and number.
            If obj.vES.Parent.SANumber.HasValue = True Then
                vSAant = obj.vES.Parent.Parent.Diagrams.FindSA(obj.vES.Parent.SANumber.Value, True)
                If vSAant Is Nothing Then
                    vSA = New bServiceAreaData(vSAant, vlon, "SA", "1", True)
                Else
                    vSA = New bServiceAreaData(vSAant, vlon, vSAant.SAName, vSAant.SANumber, True)
                End If
            Else
                vSA = New bServiceAreaData(vSAant, vlon, "SA", "1", True)
            End If

            ' Test points come from the victim earth station's direct parent, unlike the default
            ' constructor, which starts from a new, empty cGroupData.
            vTP = New bEarthStationList("Victim Test Points", obj.vES.Parent, vlon)
            ' When the result has no victim location, vES is left as Nothing. Clone and Dispose
            ' both check for Nothing before using it.
            If obj.vESLocation Is Nothing = False Then
                vES = New bEarthStationData("Victim ES Location", CType(obj.vESLocation, PointF), bEarthStationData.typES.Specific, vlon)
                vES.Image = My.Resources.es_antenna_v
                vES.SelectedImage = My.Resources.es_antenna_large_v
            End If

            iData = New gInputDataInterferer(obj)

            ' The interferer's longitude and service area are reached through iEmiss, its emission
            ' object, not through an earth station.
            Dim ilon As Single = obj.iEmiss.Parent.Parent.Parent.OrbitalPosition.Value

            Dim iSAant As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
            If obj.iEmiss.Parent.SANumber.HasValue = True Then
                iSAant = obj.iEmiss.Parent.Parent.Diagrams.FindSA(obj.iEmiss.Parent.SANumber.Value, True)
                If iSAant Is Nothing Then
                    iSA = New bServiceAreaData(iSAant, ilon, "SA", "1", True)
                Else
                    iSA = New bServiceAreaData(iSAant, ilon, iSAant.SAName, iSAant.SANumber, True)
                End If
            Else
                iSA = New bServiceAreaData(iSAant, ilon, "SA", "1", True)
            End If

            iTP = New bEarthStationList("Interferer Test Points", obj.iEmiss.Parent, ilon)
            If obj.iESLocation Is Nothing = False Then
                iES = New bEarthStationData("Interferer ES Location", CType(obj.iESLocation, PointF), bEarthStationData.typES.Specific, ilon)
                iES.Image = My.Resources.es_antenna_i
                iES.SelectedImage = My.Resources.es_antenna_large_i
            End If

            ' The overlap data is assigned directly without Clone, unlike the constraints on the
            ' next step.
            assData = obj.freq

            ' Constraints are cloned only when present; otherwise objConstraints keeps its default
            ' value.
            If obj.objConstraints Is Nothing = False Then objConstraints = obj.objConstraints.Clone()

            AssumptionUseESInterpolation = obj.AssumptionUseESInterpolation

        End Sub

#End Region

#Region "Data Conversion"

        ''' <summary>
        ''' Converts each victim property-grid wrapper into its data object, links them into one
        ''' hierarchy, and hands all five back through ByRef parameters. Callers therefore receive
        ''' an already connected tree.
        ''' </summary>
        Public Sub ToVData(ByRef vNotice As cNoticeData, ByRef vBeam As cBeamData, ByRef vGroup As cGroupData, ByRef vEmiss As cEmissionData, ByRef vES As cAssociatedEarthStationData)

            vNotice = vData.Notice.ToNoticeData
            vBeam = vData.Beam.ToBeamData
            vGroup = vData.Group.ToGroupData
            vEmiss = vData.Emiss.ToEmissionData
            ' Inside this method vES names the ByRef cAssociatedEarthStationData parameter, which
            ' shadows the holder's bEarthStationData field of the same name.
            vES = vData.ES.ToAssociatedEarthStationData

            ' Linking happens only after all five objects exist: notice takes the beam, beam takes
            ' the group, and the group takes both the emission and the associated earth station.
            vNotice.AddBeam(vBeam)
            vBeam.AddGroup(vGroup)
            vGroup.AddEmission(vEmiss)
            vGroup.AddAssociatedEarthStation(vES)

            ' The group gets a clone of FreqData rather than the instance that the property grid
            ' edits.
            vGroup.Freq = vData.FreqData.Clone

        End Sub

        ''' <summary>
        ''' Builds the interferer hierarchy in exactly the same steps as ToVData, reading from
        ''' iData.
        ''' </summary>
        Public Sub ToIData(ByRef iNotice As cNoticeData, ByRef iBeam As cBeamData, ByRef iGroup As cGroupData, ByRef iEmiss As cEmissionData, ByRef iES As cAssociatedEarthStationData)

            iNotice = iData.Notice.ToNoticeData
            iBeam = iData.Beam.ToBeamData
            iGroup = iData.Group.ToGroupData
            iEmiss = iData.Emiss.ToEmissionData
            iES = iData.ES.ToAssociatedEarthStationData

            iNotice.AddBeam(iBeam)
            iBeam.AddGroup(iGroup)
            iGroup.AddEmission(iEmiss)
            iGroup.AddAssociatedEarthStation(iES)

            iGroup.Freq = iData.FreqData.Clone

        End Sub

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' Makes a copy in two steps. It first creates a holder through the default constructor,
        ''' then overwrites each field whose source is not Nothing with that source's Clone.
        ''' </summary>
        Public Function Clone() As InputDataHolder

            ' Because the new holder starts fully defaulted, a Nothing field in the source does
            ' not stay Nothing in the copy. For example, a source built from a result with no
            ' victim location has vES = Nothing, but its clone keeps the default vES at point (0,
            ' 0).
            Dim retObj As New InputDataHolder

            With retObj

                If vData Is Nothing = False Then .vData = vData.Clone

                If vSA Is Nothing = False Then .vSA = CType(vSA.Clone, bServiceAreaData)
                If vTP Is Nothing = False Then .vTP = CType(vTP.Clone, bEarthStationList)
                If vCO Is Nothing = False Then .vCO = CType(vCO.Clone, bContourData)
                If vES Is Nothing = False Then .vES = CType(vES.Clone, bEarthStationData)

                If iData Is Nothing = False Then .iData = iData.Clone

                If iSA Is Nothing = False Then .iSA = CType(iSA.Clone, bServiceAreaData)
                If iTP Is Nothing = False Then .iTP = CType(iTP.Clone, bEarthStationList)
                If iES Is Nothing = False Then .iES = CType(iES.Clone, bEarthStationData)

                ' Unlike the constructor from a result, Clone gives the overlap data its own copy.
                If assData Is Nothing = False Then .assData = assData.Clone

                If objConstraints Is Nothing = False Then .objConstraints = objConstraints.Clone

                .AssumptionUseESInterpolation = AssumptionUseESInterpolation

            End With

            Return retObj

        End Function

        ''' <summary>
        ''' Satisfies ICloneable by returning the typed Clone result as Object.
        ''' </summary>
        Public Function ICloneable_Clone() As Object Implements ICloneable.Clone

            Return Clone()

        End Function

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' disposedValue makes repeat calls do nothing. Only the first call with disposing =
            ' True releases the map objects.
            If Not Me.disposedValue Then
                If disposing Then

                    ' Only the seven map objects are disposed here. vData, iData, assData and
                    ' objConstraints are not touched.
                    If vSA Is Nothing = False Then vSA.Dispose()
                    If vTP Is Nothing = False Then vTP.Dispose()
                    If vCO Is Nothing = False Then vCO.Dispose()
                    If vES Is Nothing = False Then vES.Dispose()

                    If iSA Is Nothing = False Then iSA.Dispose()
                    If iTP Is Nothing = False Then iTP.Dispose()
                    If iES Is Nothing = False Then iES.Dispose()

                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

    <Serializable()> _
    Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

#Region "Variable Declarations"

        ''' <summary>
        ''' Marked NonSerialized so that any handlers subscribed to this event are not written out
        ''' when the object is serialized.
        ''' </summary>
        <NonSerialized()> _
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' The category, display name and description attributes control how the property grid
        ''' shows this property. The expandable converter lets the nested notice data open as its
        ''' own sub-properties.
        ''' </summary>
        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Network Parameters"), _
        ComponentModel.Description("Victim Network Parameters."), _
        ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Notice As gNoticeData

        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Beam Parameters"), _
        ComponentModel.Description("Victim Beam Parameters."), _
        ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Beam As gBeamData

        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Group Parameters"), _
        ComponentModel.Description("Group Parameters."), _
        ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Group As gGroupData

        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Emission Parameters"), _
        ComponentModel.Description("Emission Parameters."), _
        ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property Emiss As gEmissionData

        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Associated Earth Station Parameters"), _
        ComponentModel.Description("Associated Earth Station Parameters."), _
        ComponentModel.TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Property ES As gAssociatedEarthStationData

        ''' <summary>
        ''' FrequencyEditor provides the drop-down editor in the grid, and FrequencyConverter
        ''' provides the text shown in the grid cell.
        ''' </summary>
        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Frequency Range"), _
        ComponentModel.Description("Frequency data."), _
        ComponentModel.Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        ComponentModel.TypeConverter(GetType(FrequencyConverter))> _
        Public Property FreqData As Frequencies

        ''' <summary>
        ''' Reference value used by ShouldSerializeFreqData and ResetFreqData.
        ''' </summary>
        Private FreqData_Default As Frequencies

        ''' <summary>
        ''' ShouldSerializeX and ResetX are found by name through component-model reflection; they
        ''' control the grid's bold display of changed values and its Reset command.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return FreqData.Equals(FreqData_Default)
        End Function

        ''' <summary>
        ''' Builds a new Frequencies instance from the default's Data instead of reusing the default
        ''' object itself.
        ''' </summary>
        Private Sub ResetFreqData()
            FreqData = New Frequencies(FreqData_Default.Data, False, 0)
        End Sub

        ''' <summary>
        ''' Accepts any Frequencies instance. Anything else shows an "Invalid Format" message and
        ''' returns False.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean

            If TypeOf objValue Is Frequencies Then

                Return True

            Else

                Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                                                                                             "Frequency Data is of an incorrect format.", _
                                                                                             frmMessage.enumButton.Button1, "OK", "", "", "", False)

                Return False

            End If

        End Function

        ''' <summary>
        ''' The analysis frequency is kept as the text the user typed. Its parsed number is held in
        ''' Freq_Value and any expression text in Freq_Maths.
        ''' </summary>
        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Analysis Frequency"), _
        ComponentModel.Description("Frequency data.")> _
        Public Property Freq As String

        ''' <summary>
        ''' Freq, Freq_Maths and Freq_Value are a set: Reset and ValidateUpdate always assign all of
        ''' them, or both of the backing fields, together.
        ''' </summary>
        Private Freq_Default As Nullable(Of Single)

        Private Function ShouldSerializeFreq() As Boolean
            Return If(Freq = Freq_Default.ToString, True, False)
        End Function

        ''' <summary>
        ''' Restores all three parts of the frequency at once, so the text, the expression and the
        ''' parsed value cannot disagree after a reset.
        ''' </summary>
        Private Sub ResetFreq()
            Freq = Freq_Default.ToString
            Freq_Maths = ""
            Freq_Value = Freq_Default
        End Sub

        Private Freq_Maths As String
        Public Freq_Value As Nullable(Of Single)

        ''' <summary>
        ''' Parses a proposed frequency. Empty input clears the value and is accepted. Text that
        ''' CommonRoutines treats as a maths expression is evaluated, and its text is kept. Any
        ''' other text must parse as a Single. Both kinds of failure show a message and return False
        ''' without changing the backing fields.
        ''' </summary>
        Private Function ValidateUpdateFreq(ByVal objValue As Object) As Boolean

            ' Nothing and empty text both count as no value: Freq_Value becomes Nothing and the
            ' method still returns True.
            If objValue Is Nothing OrElse objValue.ToString = "" Then

                Freq_Maths = ""
                Freq_Value = Nothing

            Else

                Dim strValue As String = objValue.ToString

                ' Expressions are checked first, so text accepted as an expression never reaches
                ' Single.TryParse.
                If CommonRoutines.IsMathsExpression(strValue) = True Then

                    Dim maths As Nullable(Of Double) = CommonRoutines.MathsParse(strValue)

                    If maths Is Nothing = False AndAlso maths.HasValue = True Then

                        Freq_Maths = strValue
                        ' MathsParse returns a Double, which is narrowed to Single here, so digits
                        ' beyond Single precision are lost.
                        Freq_Value = CSng(maths)

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Could not parse maths expression specified for Frequency.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        ' Returning False here leaves Freq_Maths and Freq_Value holding their
                        ' previous values.
                        Return False

                    End If

                Else

                    Dim value As Single

                    ' Single.TryParse uses the current culture, so the decimal separator accepted
                    ' depends on regional settings. An input of "6.5" on a '.' culture sets
                    ' Freq_Value to 6.5 and clears Freq_Maths.
                    If Single.TryParse(strValue, value) = True Then

                        Freq_Maths = ""
                        Freq_Value = value

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Frequency must be a numeric value.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        Return False

                    End If

                End If

            End If

            Return True

        End Function

        ''' <summary>
        ''' The overlap bandwidth follows the same pattern as Freq: text, a _Maths expression and a
        ''' parsed _Value, with default, reset and validation members.
        ''' </summary>
        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Analysis Overlap Bandwidth"), _
        ComponentModel.Description("Bandwidth of the assessed frequency overlap (kHz).")> _
        Public Property OverlapBW As String

        Private OverlapBW_Default As Nullable(Of Single)

        Private Function ShouldSerializeOverlapBW() As Boolean
            Return If(OverlapBW = OverlapBW_Default.ToString, True, False)
        End Function

        Private Sub ResetOverlapBW()
            OverlapBW = OverlapBW_Default.ToString
            OverlapBW_Maths = ""
            OverlapBW_Value = OverlapBW_Default
        End Sub

        Private OverlapBW_Maths As String
        Public OverlapBW_Value As Nullable(Of Single)

        ''' <summary>
        ''' Uses the same three-way parse as ValidateUpdateFreq, writing to the OverlapBW backing
        ''' fields and naming Overlap Bandwidth in its messages.
        ''' </summary>
        Private Function ValidateUpdateOverlapBW(ByVal objValue As Object) As Boolean

            If objValue Is Nothing OrElse objValue.ToString = "" Then

                OverlapBW_Maths = ""
                OverlapBW_Value = Nothing

            Else

                Dim strValue As String = objValue.ToString

                If CommonRoutines.IsMathsExpression(strValue) = True Then

                    Dim maths As Nullable(Of Double) = CommonRoutines.MathsParse(strValue)

                    If maths Is Nothing = False AndAlso maths.HasValue = True Then

                        OverlapBW_Maths = strValue
                        OverlapBW_Value = CSng(maths)

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateOverlapBW.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Could not parse maths expression specified for Overlap Bandwidth.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        Return False

                    End If

                Else

                    Dim value As Single

                    If Single.TryParse(strValue, value) = True Then

                        OverlapBW_Maths = ""
                        OverlapBW_Value = value

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateOverlapBW.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Overlap Bandwidth must be a numeric value.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        Return False

                    End If

                End If

            End If

            Return True

        End Function

        ''' <summary>
        ''' Additional isolation follows the same text, expression and value pattern as the other
        ''' numeric inputs.
        ''' </summary>
        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Additional Isolation"), _
        ComponentModel.Description("Additional Isolation.")> _
        Public Property AdditionalIsolation As String

        Private AdditionalIsolation_Default As Nullable(Of Single)

        Private Function ShouldSerializeAdditionalIsolation() As Boolean
            Return If(AdditionalIsolation = AdditionalIsolation_Default.ToString, True, False)
        End Function

        Private Sub ResetAdditionalIsolation()
            AdditionalIsolation = AdditionalIsolation_Default.ToString
            AdditionalIsolation_Maths = ""
            AdditionalIsolation_Value = AdditionalIsolation_Default
        End Sub

        Private AdditionalIsolation_Maths As String
        Public AdditionalIsolation_Value As Nullable(Of Single)

        ''' <summary>
        ''' Empty input clears the isolation. A parsed expression or number is stored as a Single.
        ''' An input that cannot be parsed shows a message and returns False without changing the
        ''' stored fields.
        ''' </summary>
        Private Function ValidateUpdateAdditionalIsolation(ByVal objValue As Object) As Boolean

            If objValue Is Nothing OrElse objValue.ToString = "" Then

                AdditionalIsolation_Maths = ""
                AdditionalIsolation_Value = Nothing

            Else

                Dim strValue As String = objValue.ToString

                If CommonRoutines.IsMathsExpression(strValue) = True Then

                    Dim maths As Nullable(Of Double) = CommonRoutines.MathsParse(strValue)

                    If maths Is Nothing = False AndAlso maths.HasValue = True Then

                        AdditionalIsolation_Maths = strValue
                        AdditionalIsolation_Value = CSng(maths)

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateAdditionalIsolation.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Could not parse maths expression specified for Additional Isolation.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        Return False

                    End If

                Else

                    Dim value As Single

                    If Single.TryParse(strValue, value) = True Then

                        AdditionalIsolation_Maths = ""
                        AdditionalIsolation_Value = value

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateAdditionalIsolation.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Additional Isolation must be a numeric value.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        Return False

                    End If

                End If

            End If

            Return True

        End Function

        ''' <summary>
        ''' When BWAdjustmentFactor_Value is Nothing, no custom factor has been entered.
        ''' </summary>
        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Custom Bandwidth Adjustment Factor"), _
        ComponentModel.Description("Provide a custom bandwidth adjustment factor which will be used in place of the calculated value.")> _
        Public Property BWAdjustmentFactor As String


        Private BWAdjustmentFactor_Default As Nullable(Of Single)

        Private Function ShouldSerializeBWAdjustmentFactor() As Boolean
            Return If(BWAdjustmentFactor = BWAdjustmentFactor_Default.ToString, True, False)
        End Function

        Private Sub ResetBWAdjustmentFactor()
            BWAdjustmentFactor = BWAdjustmentFactor_Default.ToString
            BWAdjustmentFactor_Maths = ""
            BWAdjustmentFactor_Value = BWAdjustmentFactor_Default
        End Sub

        Private BWAdjustmentFactor_Maths As String
        Public BWAdjustmentFactor_Value As Nullable(Of Single)

        ''' <summary>
        ''' Uses the same parse rules as ValidateUpdateFreq, applied to the bandwidth adjustment
        ''' factor fields.
        ''' </summary>
        Private Function ValidateUpdateBWAdjustmentFactor(ByVal objValue As Object) As Boolean

            If objValue Is Nothing OrElse objValue.ToString = "" Then

                BWAdjustmentFactor_Maths = ""
                BWAdjustmentFactor_Value = Nothing

            Else

                Dim strValue As String = objValue.ToString

                If CommonRoutines.IsMathsExpression(strValue) = True Then

                    Dim maths As Nullable(Of Double) = CommonRoutines.MathsParse(strValue)

                    If maths Is Nothing = False AndAlso maths.HasValue = True Then

                        BWAdjustmentFactor_Maths = strValue
                        BWAdjustmentFactor_Value = CSng(maths)

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateBWAdjustmentFactor.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Could not parse maths expression specified for Bandwidth Adjustment Factor.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        Return False

                    End If

                Else

                    Dim value As Single

                    If Single.TryParse(strValue, value) = True Then

                        BWAdjustmentFactor_Maths = ""
                        BWAdjustmentFactor_Value = value

                    Else

                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateBWAdjustmentFactor.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, _
                                                                                                     "Bandwidth Adjustment Factor must be a numeric value.", _
                                                                                                     frmMessage.enumButton.Button1, "OK", "", "", "", False)

                        Return False

                    End If

                End If

            End If

            Return True

        End Function

        ''' <summary>
        ''' RequiredCI has the same text, expression and value backing members as the other numeric
        ''' inputs.
        ''' </summary>
        <ComponentModel.CategoryAttribute("Victim Data"), _
        ComponentModel.DisplayName("Custom Required C/I"), _
        ComponentModel.Description("Provide a custom required C/I which will be used in place of the calculated value.")> _
        Public Property RequiredCI As String

        ''' <summary>
        ''' ShouldSerializeRequiredCI compares the RequiredCI text with this default's ToString, and
        ''' ResetRequiredCI restores all three RequiredCI fields from it.
        ''' </summary>
        Private RequiredCI_Default As Nullable(Of Single)

        Private Function ShouldSerializeRequiredCI() As Boolean
            Return If(RequiredCI = RequiredCI_Default.ToString, True, False)
        End Function

        Private Sub ResetRequiredCI()
            RequiredCI = RequiredCI_Default.ToString
            RequiredCI_Maths = ""
            RequiredCI_Value = RequiredCI_Default
        End Sub

        Private RequiredCI_Maths As String
        Public RequiredCI_Value As Nullable(Of Single)

        Private Note_Default As String

#End Region

    End Class

#End Region

End Class
