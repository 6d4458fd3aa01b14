' Defines record wrappers for frequency, associated earth station and associated space station
' rows. It also holds the service class enumeration and the type converters that turn display
' captions into enumeration values and back. Each record class is built from a DataRow and its
' columns by the shared Data base, then reads fields by column name through values(...). The typed
' accessors treat Nothing from values as an absent field and return a null Nullable. OutputFields
' gives each record's select-all expression, Key joins identifying columns with "|", and GroupLink
' returns grp_id. Shared Type and StationType overloads decode single-letter codes without needing
' an instance.
Option Strict Off
Option Explicit On

Imports ZendaDor.Utilities
Imports System.ComponentModel
Imports System.Data.OleDb

Partial Public Class FilingData

#Region "Subclasses - Data"

    Partial Public Class ServiceClassData
        Inherits FilingData.Data

        Partial Public Class ClassTypeConverter
            Inherits EnumConverter

            ''' <summary>
            ''' Maps the exact display captions below to typClass members so a TypeDescriptor user
            ''' such as a property grid can turn chosen text back into the enum. A caption must
            ''' match character for character, spelling included, or it falls through to the base
            ''' converter, as does any non-string value.
            ''' </summary>
            Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
                If TypeOf value Is String Then
                    Dim svalue As String = CType(value, String)

                    Select Case svalue

                        Case "Broadcasting Satellite Service (Sound)" : Return typClass.BSS_Sound
                        Case "Broadcasting Satellite Service (TV)" : Return typClass.BSS_TV

                        Case "Fixed Satellite Service" : Return typClass.FSS

                        Case "Inter-Satellite Service" : Return typClass.InterSatellite

                        Case "Meterological Satellite Service" : Return typClass.Metereological

                        Case "Mobile Satellite Service" : Return typClass.MSS
                        Case "Maritime Mobile Satellite Service" : Return typClass.MSS_Maritime
                        Case "Aeronautical Mobile Satellite Service" : Return typClass.MSS_Aeronautical
                        ' The "(R)" and "(OR)" aeronautical captions map to members declared near
                        ' the end of the enum, not next to MSS_Aeronautical.
                        Case "Aeronautical Mobile Satellite Service (R)" : Return typClass.MSS_Aeronautical_R
                        Case "Aeronautical Mobile Satellite Service (OR)" : Return typClass.MSS_Aeronautical_OR
                        Case "Land Mobile Satellite Service" : Return typClass.MSS_Land

                        Case "Space Operation Service" : Return typClass.SpaceOperations
                        Case "Space Telecommand" : Return typClass.Space_Telecommand
                        Case "Space Tracking" : Return typClass.Space_Tracking
                        Case "Space Telemetry" : Return typClass.Space_Telemetry
                        Case "Amateur-Satellite Service" : Return typClass.Amateur
                        Case "Standard Frequency-Satellite Service" : Return typClass.StandardFrequency
                        Case "Radiodetermination-Satellite Service" : Return typClass.RadioDetermination
                        Case "Space Research" : Return typClass.SpaceResearch
                        Case "Radionavigation-Satellite Service" : Return typClass.RadioNavigation
                        Case "Aeronautical Radionavigation-Satellite Service" : Return typClass.AeronauticalRadionavigation
                        Case "Maritime Radionavigation-Satellite Service" : Return typClass.MaritimeRadionavigation
                        Case "Earth Exploration-Satellite Service" : Return typClass.EarthExploration
                        Case "Time Signal-Satellite Service" : Return typClass.TimeSignal
                        Case "Space Research (active sensor)" : Return typClass.SpaceResearchActive
                        Case "Space Research (passive sensor)" : Return typClass.SpaceResearchPassive
                        Case "Earth Exploration-Satellite Service (active sensor)" : Return typClass.EarthExplorationActive
                        Case "Earth Exploration-Satellite Service (passive sensor)" : Return typClass.EarthExplorationPassive

                        ' "Other" maps to the explicit value 255, kept apart from the sequentially
                        ' numbered members.
                        Case "Other" : Return typClass.Other

                    End Select
                End If
                ' Fallback for strings not matched above: the base EnumConverter parses member
                ' names, which is the only text route to members that have no caption here, for
                ' example "Fixed".
                Return MyBase.ConvertFrom(context, culture, value)
            End Function
        End Class

        ''' <summary>
        ''' Byte-backed enum whose members take implicit values from 0 upward in declaration order.
        ''' BSS_Sound is 0, EarthExplorationPassive 25, MSS_Aeronautical_R 26 and
        ''' MSS_Aeronautical_OR 27, and the block after the comment runs from 28 to 76. Inserting or
        ''' reordering a member shifts the Byte value of every member after it.
        ''' </summary>
        <TypeConverter(GetType(ClassTypeConverter))> Public Enum typClass As Byte 'icsServiceClass
            BSS_Sound
            BSS_TV
            FSS
            InterSatellite
            Metereological
            MSS
            MSS_Maritime
            MSS_Aeronautical
            MSS_Land
            SpaceOperations
            Space_Telecommand
            Space_Tracking
            Space_Telemetry
            Amateur
            StandardFrequency
            RadioDetermination
            SpaceResearch
            RadioNavigation
            AeronauticalRadionavigation
            MaritimeRadionavigation
            EarthExploration
            TimeSignal
            SpaceResearchActive
            SpaceResearchPassive
            EarthExplorationActive
            EarthExplorationPassive
            MSS_Aeronautical_R
            MSS_Aeronautical_OR
            ' Services the analyses name that ClassType(stn_cls) does not return.
            Ancillary_Broadcast_Feeder_Links
            Art21Criteria
            BC_ALLOT
            BC_FG
            BS
            BSS_Region1
            BSS_Region3
            BrillouinDownStream
            Broadcast_Auxiliary
            Broadcast_Contribution
            Broadcast_Feeder_Links
            Broadcast_Feeder_for_Digital_Broadcast_Service
            Broadcasting
            Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting
            Digital_Audio_Broadcast
            Digital_Broadcast_Service
            EESS_Pas_Earth_to_space
            EESS_Pas_Space_to_Earth
            FR23
            FR25
            FeederlinkDown30AB_Art7_AP30B_Mexico_US
            FeederlinkDown30A_Art7_AP30B
            Fixed
            Fixed_0
            ISM
            ISN
            ISR
            ISS
            LR_TRK_DNAV
            LR_TRK_UPA
            LR_TRK_UPAV
            Land_Mobile
            MOBILE
            MetAids_Earth
            Meteorology_20
            Mob_Except_Aero
            Mob_Except_Aero_to_land
            Naut_Mobile
            Outside_Broadcast
            RLS_Earth
            RSM
            RSR
            RSS
            SOS_SRS_A
            SOS_SRS_P
            SRS_Passive
            Satellite_News_Gathering
            U
            vsmall_letter_u

            ''' <summary>
            ''' The explicit 255 keeps Other at the Byte maximum regardless of what is added above,
            ''' as long as the implicit members stay below 255.
            ''' </summary>
            Other = 255
        End Enum

    End Class

    '------------------------------------------------------------------------------------------

    <Serializable()> Public Class FrequencyData 'also known as 8A Block
        Inherits Data

        ''' <summary>
        ''' Builds an SQLExpression from "ALL" and "[freq].*", the SQL text that selects every
        ''' column of the freq table.
        ''' </summary>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[freq].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' Identifies a frequency row by grp_id and seq_no joined with "|", so group 12, sequence 3
        ''' gives "12|3"; two rows share a key only when both fields match.
        ''' </summary>
        Public Overrides Function Key() As String
            Return Join(New List(Of String) From {values("grp_id").ToString, values("seq_no").ToString}.ToArray, "|")
        End Function

        ''' <summary>
        ''' Returns grp_id so this row can be matched with other records of the same group. With
        ''' Option Strict Off, the field value is converted to String implicitly.
        ''' </summary>
        Public Function GroupLink() As String
            Return values("grp_id")  '21-Nov-2010
        End Function

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Passes freq_min and freq_max as text with the unit fixed to MHz, so the stored columns
        ''' are read as megahertz; parsing the text is left to Frequency.
        ''' </summary>
        Public Function ToFreq() As Frequency
            Return New Frequency(values("freq_min").ToString, values("freq_max").ToString, Frequency.enumType.MHz)
        End Function

    End Class

    '------------------------------------------------------------------------------------------

    <Serializable()> Public Class AssociatedEarthStationData 'also known as 5C Block
        Inherits Data

        ''' <summary>
        ''' Starts as an empty list for every instance, so code reading it never meets Nothing; the
        ''' constructor does not fill it.
        ''' </summary>
        Public AP30B_Ref_Se As New List(Of AP30BRefSEData)

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[e_as_stn].*", SQL.Search.typExpression.typString)
        End Function

        ''' <summary>
        ''' Shows the station name (stn_name) wherever the object is displayed as text, such as in
        ''' lists and property grids.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name()
        End Function

        ''' <summary>
        ''' Same grp_id|seq_no scheme as FrequencyData, e.g. "7|1"; earth station records within one
        ''' group are told apart by seq_no.
        ''' </summary>
        Public Overrides Function Key() As String
            Return Join(New List(Of String) From {values("grp_id").ToString, values("seq_no").ToString}.ToArray, "|")
        End Function

        Public Function GroupLink() As String
            Return values("grp_id")  '21-Nov-2010
        End Function

        Public Function Name() As String
            Return values("stn_name")
        End Function

        ''' <summary>
        ''' Nothing yields a null Integer?. Otherwise DirectCast needs the stored object to be
        ''' exactly a boxed Integer, unlike the CInt used by the pattern and sequence accessors,
        ''' which converts any numeric or numeric-text value.
        ''' </summary>
        Public Function NoiseTemperature() As Integer?
            Dim obj As Object = values("noise_t")
            Return If(obj Is Nothing, Nothing, New Integer?(DirectCast(obj, Integer)))
        End Function

        ''' <summary>
        ''' Same pattern for Single: DirectCast succeeds only if the stored value already is a
        ''' Single. Gain and Diameter follow the same rule.
        ''' </summary>
        Public Function Beamwidth() As Single?
            Dim obj As Object = values("bmwdth")
            Return If(obj Is Nothing, Nothing, New Single?(DirectCast(obj, Single)))
        End Function

        ''' <summary>
        ''' CInt converts the value, so a Short, Decimal or numeric string also works; Nothing gives
        ''' a null result.
        ''' </summary>
        Public Function CoPolarRadiationPatternCode() As Integer?
            Dim obj As Object = values("pattern_id")
            Return If(obj Is Nothing, Nothing, New Integer?(CInt(obj)))
        End Function

        Public Function CrossPolarRadiationPatternCode() As Integer?
            Dim obj As Object = values("pattern_id_x")
            Return If(obj Is Nothing, Nothing, New Integer?(CInt(obj)))
        End Function

        Public Function Gain() As Single?
            Dim obj As Object = values("gain")
            Return If(obj Is Nothing, Nothing, New Single?(DirectCast(obj, Single)))
        End Function

        ''' <summary>
        ''' Reads seq_no as an Integer?; Key uses the same field as text.
        ''' </summary>
        Public Function SequenceNumber() As Integer?
            Dim obj As Object = values("seq_no")
            Return If(obj Is Nothing, Nothing, New Integer?(CInt(obj)))
        End Function

        Public Function Diameter() As Single?
            Dim obj As Object = values("ant_diam")
            Return If(obj Is Nothing, Nothing, New Single?(DirectCast(obj, Single)))
        End Function

        ''' <summary>
        ''' Decodes this row's stn_type code through the shared overload below.
        ''' </summary>
        Public Function [Type]() As typAssociatedEarthStation
            Return [Type](values("stn_type"))
        End Function

        ''' <summary>
        ''' Shared so a raw stn_type value can be classified without a record. Nothing gives None;
        ''' "S", "T" and "P" give Specific, Typical and TestPoint; any other text, including an
        ''' empty string, gives Unknown. WorstCase and CentreOfCoverage are never returned here.
        ''' </summary>
        Public Shared Function [Type](ByVal obj As Object) As typAssociatedEarthStation
            If obj Is Nothing Then Return typAssociatedEarthStation.None

            Select Case obj.ToString
                Case "S" : Return typAssociatedEarthStation.Specific
                Case "T" : Return typAssociatedEarthStation.Typical
                Case "P" : Return typAssociatedEarthStation.TestPoint
                Case Else : Return typAssociatedEarthStation.Unknown
            End Select
        End Function

        ''' <summary>
        ''' Returns X as longitude and Y as latitude, in decimal degrees. The decimal columns win
        ''' when both are present; otherwise degree, minute and second columns are combined. If
        ''' neither set is complete, the result is Nothing.
        ''' </summary>
        Public Function Location() As PointF?
            Dim objlongdec As Object = values("long_dec") 'replaces values("lon_dec") as of 21-Nov-2010
            Dim objlatdec As Object = values("lat_dec")

            ' Both decimal values are used as stored; no hemisphere column is applied to them.
            If objlongdec IsNot Nothing AndAlso objlatdec IsNot Nothing Then Return New PointF(CSng(objlongdec), CSng(objlatdec))

            Dim objlonew As Object = values("long_ew")
            Dim objlondeg As Object = values("long_deg") 'replaces values("longitude")
            Dim objlonmin As Object = values("long_min")
            Dim objlonsec As Object = values("long_sec")

            Dim objlatns As Object = values("lat_ns")
            Dim objlatdeg As Object = values("lat_deg") 'replaces values("latitude")
            Dim objlatmin As Object = values("lat_min")
            Dim objlatsec As Object = values("lat_sec")

            ' Hemisphere letters and whole degrees are required; minutes and seconds default to 0
            ' when absent.
            If objlonew IsNot Nothing AndAlso objlondeg IsNot Nothing AndAlso objlatns IsNot Nothing AndAlso objlatdeg IsNot Nothing Then
                Dim londeg As Single = CSng(objlondeg)
                Dim lonmin As Single = If(objlonmin Is Nothing, 0.0F, CSng(objlonmin))
                Dim lonsec As Single = If(objlonsec Is Nothing, 0.0F, CSng(objlonsec))
                ' Example: 10 deg 30 min 36 sec gives 10 + 0.5 + 0.01 = 10.51, and long_ew "W"
                ' then makes it -10.51.
                Dim longitude As Single = londeg + lonmin / 60 + lonsec / 3600
                ' Only "W" flips the sign; "E" or any other letter leaves longitude positive.
                ' Likewise, only "S" negates latitude below.
                If objlonew.ToString = "W" Then longitude *= -1

                Dim latdeg As Single = CSng(objlatdeg)
                Dim latmin As Single = If(objlatmin Is Nothing, 0.0F, CSng(objlatmin))
                Dim latsec As Single = If(objlatsec Is Nothing, 0.0F, CSng(objlatsec))
                Dim latitude As Single = latdeg + latmin / 60 + latsec / 3600
                If objlatns.ToString = "S" Then latitude *= -1

                Return New PointF(longitude, latitude)
            End If

            ' Returns a null PointF? rather than a point at 0,0, so callers can tell a missing
            ' location from one on the equator at the prime meridian.
            Return Nothing
        End Function

        ''' <summary>
        ''' Byte-backed, with implicit values from None = 0 to CentreOfCoverage = 6. The Type
        ''' decoder above produces only the first five; WorstCase and CentreOfCoverage never come
        ''' from decoding stn_type.
        ''' </summary>
        <TypeConverter(GetType(AssociatedEarthStationTypeConverter))> Public Enum typAssociatedEarthStation As Byte 'known as icsEarthStationType or ExtendedValues.Block5C.station_type  'icsEarthStationType
            None 'Associated Earth Station is not presented in the Data or it is (unknown?) field blank (Unknown on the mask) 
            Specific 'an earth station in the Table data
            Typical 'all earth stations in the Network
            TestPoint 'used to detect the problem of EPFD
            Unknown 'some test cases return a letter not defined in the spec, this catches that
            WorstCase
            CentreOfCoverage
        End Enum

        ''' <summary>
        ''' Gives None, Specific, TestPoint and Typical friendly captions and parses them back.
        ''' Other members use the base EnumConverter's member-name handling in both directions.
        ''' </summary>
        Public Class AssociatedEarthStationTypeConverter
            Inherits EnumConverter

            Public Sub New()
                MyBase.New(GetType(typAssociatedEarthStation))
            End Sub

            ''' <summary>
            ''' For string targets, returns "(none)", "Specific", "Test Point" or "Typical".
            ''' Unknown, WorstCase and CentreOfCoverage fall through to the base, which yields their
            ''' member names, e.g. "WorstCase".
            ''' </summary>
            Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is typAssociatedEarthStation Then
                    Select Case CType(value, typAssociatedEarthStation)
                        Case typAssociatedEarthStation.None : Return "(none)"
                        Case typAssociatedEarthStation.Specific : Return "Specific"
                        Case typAssociatedEarthStation.TestPoint : Return "Test Point"
                        Case typAssociatedEarthStation.Typical : Return "Typical"
                    End Select
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            ''' <summary>
            ''' Inverse of ConvertTo for the same four captions, so each one round-trips. "Test
            ''' Point" with its space maps to TestPoint; "TestPoint" without the space is left to
            ''' the base converter, which parses it as a member name.
            ''' </summary>
            Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
                If TypeOf value Is String Then
                    Dim svalue As String = CType(value, String)

                    Select Case svalue
                        Case "(none)" : Return typAssociatedEarthStation.None
                        Case "Specific" : Return typAssociatedEarthStation.Specific
                        Case "Test Point" : Return typAssociatedEarthStation.TestPoint
                        Case "Typical" : Return typAssociatedEarthStation.Typical
                    End Select
                End If

                Return MyBase.ConvertFrom(context, culture, value)
            End Function

        End Class

    End Class

    '------------------------------------------------------------------------------------------

    <Serializable()> Partial Public Class AssociatedSpaceStationData 'also known as 6A Block
        Inherits Data

        Public Sub New(ByVal row As DataRow, ByVal columns As DataColumnCollection)
            MyBase.New(row, columns)
        End Sub

        ''' <summary>
        ''' Select-all expression for the s_as_stn table, built the same way as the other
        ''' OutputFields.
        ''' </summary>
        Public Shared Function OutputFields() As SQL.Search.SQLExpression
            Return New SQL.Search.SQLExpression("ALL", "[s_as_stn].*", SQL.Search.typExpression.typString)
        End Function

        Public Overrides Function ToString() As String
            Return Name()
        End Function

        ''' <summary>
        ''' Space station rows are keyed by group, satellite name and beam name rather than seq_no,
        ''' e.g. "5|SAT-A|B1". Two beams of one satellite in a group therefore get different keys.
        ''' </summary>
        Public Overrides Function Key() As String
            Return Join(New List(Of String) From {values("grp_id").ToString, values("sat_name").ToString, values("beam_name").ToString}.ToArray, "|")
        End Function

        Public Function GroupLink() As String
            Return values("grp_id")  '21-Nov-2010
        End Function

        Public Function Name() As String
            Return values("sat_name")
        End Function

        Public Function BeamName() As String
            Return values("beam_name")
        End Function

        ''' <summary>
        ''' Decodes this row's stn_type through the shared overload; the codes differ from those
        ''' used for associated earth stations.
        ''' </summary>
        Public Function StationType() As typStationType
            Return StationType(values("stn_type"))
        End Function

        ''' <summary>
        ''' Nothing and an empty string both give None, "G" gives Geo, "N" gives NonGeo, and any
        ''' other code gives Unknown.
        ''' </summary>
        Public Shared Function StationType(ByVal obj As Object) As typStationType
            If obj Is Nothing Then Return typStationType.None

            Select Case obj.ToString
                Case "" : Return typStationType.None
                Case "G" : Return typStationType.Geo
                Case "N" : Return typStationType.NonGeo
                Case Else : Return typStationType.Unknown
            End Select
        End Function

        ''' <summary>
        ''' Reads long_nom through CSng, so numeric text converts as well as numbers. Nothing gives
        ''' a null result rather than 0, which would be a valid orbital position.
        ''' </summary>
        Public Function OrbitalPosition() As Single?
            Dim obj As Object = values("long_nom")
            Return If(obj Is Nothing, Nothing, New Single?(CSng(obj)))
        End Function

        ''' <summary>
        ''' Provides captions for None, Geo and NonGeo only; any other value is left to the base
        ''' EnumConverter in both directions.
        ''' </summary>
        Public Class StationTypeConverter
            Inherits EnumConverter

            Public Sub New()
                MyBase.New(GetType(typStationType))
            End Sub

            ''' <summary>
            ''' For string targets, returns "(none)", "Geostationary" or "Non-Geostationary"; any
            ''' other value or target type goes to the base.
            ''' </summary>
            Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is typStationType Then

                    Select Case CType(value, typStationType)
                        Case typStationType.None : Return "(none)"
                        Case typStationType.Geo : Return "Geostationary"
                        Case typStationType.NonGeo : Return "Non-Geostationary"

                    End Select
                End If

                Return MyBase.ConvertTo(context, culture, value, destinationType)
            End Function

            ''' <summary>
            ''' Reverses those three captions; other strings, such as a member name like "Unknown",
            ''' are parsed by the base converter.
            ''' </summary>
            Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
                If TypeOf value Is String Then
                    Dim svalue As String = CType(value, String)

                    Select Case svalue
                        Case "(none)" : Return typStationType.None
                        Case "Geostationary" : Return typStationType.Geo
                        Case "Non-Geostationary" : Return typStationType.NonGeo

                    End Select
                End If
                Return MyBase.ConvertFrom(context, culture, value)
            End Function
        End Class

    End Class

#End Region

End Class
