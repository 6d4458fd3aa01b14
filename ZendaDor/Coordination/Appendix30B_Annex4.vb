' Computes interference between pairs of geostationary satellite filings over overlapping
' frequency assignments. It produces per-test-point downlink and uplink results, service-area grid
' results and combined up/down aggregates, each judged by how far C/I falls below a reference
' value. The public Run walks every notice pair, the private Run overloads narrow this to beam and
' group pairs that pass separation, band, conformity and priority checks, and the Perform routines
' build Result objects from link geometry and antenna gains. Results go out as events and into a
' DataCache whose strapped lists the later aggregate pass reads, and gains, grids and worst grid
' points stay cached there by object identity until ClearCache.
Imports System.Threading
Imports ZendaDor.Coordination.Data
Imports ZendaDor.FilingData
Imports ZendaDor.IDWM
Imports ZendaDor.Antenna
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.Antenna_EarthStation
Imports ZendaDor.ServiceArea_SpaceStation

Namespace Coordination
''' <summary>
''' Appendix 30B as per latest ITU BR Space Final Acts
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Appendix30B_Annex4
    ''' <summary>
    ''' Class containing information on individual earth station emission
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ResultDownlink
        Implements ResultOutput

        ''' <summary>
        ''' Victim earth station. Clone walks three Parent levels up from it, so group, beam and
        ''' notice must all be set before a result is cloned.
        ''' </summary>
        Public vES As cAssociatedEarthStationData 'Earth station receiving interfering signal
        ''' <summary>
        ''' For grid results this holds the grid vertex rather than the station's own location,
        ''' because PerformDownlinkGrid passes the vertex here.
        ''' </summary>
        Public vESLocation As Nullable(Of PointF) 'Location of es (if applicable)
        Public vEmiss As cEmissionData 'Emission in victim group
        Public iEmiss As cEmissionData 'Emission in interferer group
        Public freq As AssignmentOverlapData 'Overlap between both association emissions
        ''' <summary>
        ''' Holds the link terms. Pass, CoverI and Degradation recompute from it on every read, so
        ''' changing its fields changes those answers.
        ''' </summary>
        Public Property Result As Result 'Resulting class (what's compared for tolerances)
        ''' <summary>
        ''' Copied from the calculator's AssumptionUseCR355ROP when the result is built and carried
        ''' through Clone.
        ''' </summary>
        Public AssumptionUseCR355ROP As Boolean 'Interferer emission level restriction to reference level used
        ''' <summary>
        ''' True for results computed at a service-area grid vertex by PerformDownlinkGrid, False
        ''' for test-point results from PerformDownlink.
        ''' </summary>
        Public blnGrid As Boolean = False

        ''' <summary>
        ''' Parameterless constructor used by Clone, which then fills every field itself.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Stores the references as given, without copying, so the result shares its earth station,
        ''' emissions, overlap and Result with the caller until Clone is used.
        ''' </summary>
        Public Sub New(ByVal _vES As cAssociatedEarthStationData,
                       ByVal _vESLocation As Nullable(Of PointF),
                       ByVal _vEmiss As cEmissionData,
                       ByVal _iEmiss As cEmissionData,
                       ByVal _freq As AssignmentOverlapData,
                       ByVal _result As Result,
                       ByVal _AssumptionUseCR355ROP As Boolean,
                       ByVal _blnGrid As Boolean)
            vES = _vES
            vESLocation = _vESLocation
            vEmiss = _vEmiss
            iEmiss = _iEmiss
            freq = _freq
            Me.Result = _result
            AssumptionUseCR355ROP = _AssumptionUseCR355ROP
            blnGrid = _blnGrid
        End Sub
        ''' <summary>
        ''' Builds a deep copy: the earth station, both emissions, the overlap and the Result are
        ''' cloned. Fresh clones of each emission's group, beam and notice are then chained
        ''' together, so the copy's Parent links lead to the new objects rather than the original
        ''' group, beam and notice. vES and iEmiss each need a three-level Parent chain, or this
        ''' throws.
        ''' </summary>
        Public Function Clone() As ResultOutput Implements ResultOutput.Clone
            Dim objClone As New ResultDownlink
            objClone.vES = vES.Clone
            objClone.vEmiss = vEmiss.Clone
            'Following is a pain you end up cloning stuff you don't need to and 
            'if there is a big chain its a killer 
            'so we clean up the parents
            Dim vGroupClone = vES.Parent.Clone
            ' Each level is cloned on its own, and the Parent links are wired up by hand just
            ' below, from group to beam to notice.
            Dim vBeamClone = vES.Parent.Parent.Clone
            Dim vNoticeClone = vES.Parent.Parent.Parent.Clone
            ' The victim earth station and the victim emission both receive the one group clone
            ' made from the earth station's parent.
            objClone.vES.Parent = vGroupClone
            objClone.vEmiss.Parent = vGroupClone
            vGroupClone.Parent = vBeamClone
            vBeamClone.Parent = vNoticeClone
            'Notice clone doesn't clone the parent, there is nowhere to go from here...

            objClone.iEmiss = iEmiss.Clone
            ' The interferer chain is cloned from the emission's own parents, independently of the
            ' victim chain, so victim and interferer end up with separate notice clones even when
            ' they came from the same notice.
            Dim iGroupClone = iEmiss.Parent.Clone
            Dim iBeamClone = iEmiss.Parent.Parent.Clone
            Dim iNoticeClone = iEmiss.Parent.Parent.Parent.Clone
            objClone.iEmiss.Parent = iGroupClone
            iGroupClone.Parent = iBeamClone
            iBeamClone.Parent = iNoticeClone
            'Notice clone doesn't clone the parent, there is nowhere to go from here...

            objClone.freq = freq.Clone
            ' Nullable(Of PointF) is a value type, so plain assignment copies it.
            objClone.vESLocation = vESLocation
            objClone.Result = Me.Result.Clone

            objClone.AssumptionUseCR355ROP = AssumptionUseCR355ROP
            objClone.blnGrid = blnGrid
            Return objClone
        End Function
        ''' <summary>
        ''' Recomputed on every read from Result through the shared lookups below, so it always
        ''' reflects the current Result fields.
        ''' </summary>
        Public ReadOnly Property Pass As Boolean Implements ResultOutput.Pass
            Get
                Return PassLookup(Result)
            End Get
        End Property
        Public ReadOnly Property CoverI As Nullable(Of Single) Implements ResultOutput.CoverI
            Get
                Return CoverILookup(Result)
            End Get
        End Property
        Public ReadOnly Property Degradation As Nullable(Of Single) Implements ResultOutput.Degradation
            Get
                Return DegradationLookup(Result)
            End Get
        End Property
        ''' <summary>
        ''' Passes when the reference exceeds C/I by at most 0.05. Example: with a reference of
        ''' 23.65, a C/I of 23.62 gives 0.03 and passes, while 23.5 gives 0.15 and fails.
        ''' </summary>
        Public Shared Function PassLookup(ByVal objResult As Result) As Boolean
            Return DegradationLookup(objResult) <= 0.05
        End Function
        Public Shared Function CoverILookup(ByVal objResult As Result) As Single
            Return objResult.CoverI
        End Function
        ''' <summary>
        ''' Degradation is the reference minus C/I, so a negative value means C/I is better than the
        ''' reference.
        ''' </summary>
        Public Shared Function DegradationLookup(ByVal objResult As Result) As Single
            Return ReferenceValueLookup(objResult) - objResult.CoverI
        End Function
        ''' <summary>
        ''' Takes the smallest of the fixed cap, the accepted C/I when one is stored, and C/N plus
        ''' 11.65. Example: C/N 12 with no accepted value gives min(26.65, 23.65) = 23.65, and an
        ''' accepted value of 20 would lower it to 20.
        ''' </summary>
        Public Shared Function ReferenceValueLookup(ByVal objResult As Result) As Single
            Dim dblAnswer As Single = MaxReferenceValue
            Dim objCIAccepted As Nullable(Of Single) = objResult.CIAccepted
            ' With high C/N this term exceeds the cap, and the cap decides. Example: C/N 16 gives
            ' 27.65, so 26.65 is used.
            Dim dblCN As Single = objResult.CoverN + 11.65
            If objCIAccepted.HasValue Then
                Return Math.Min(Math.Min(dblAnswer, objCIAccepted.Value), dblCN)
            Else
                Return Math.Min(dblAnswer, dblCN)
            End If
        End Function
        ''' <summary>
        ''' Upper bound for the downlink reference value; ReferenceValueLookup never returns more
        ''' than this.
        ''' </summary>
        Private Shared ReadOnly Property MaxReferenceValue As Single
            Get
                Return 26.65
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Class which group together common notice information for output to be recorded, one for each pair of (downlink/uplink) frequency assignment combinations
    ''' Uses elements from component cResultOutput class
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ResultUplink
        Implements ResultOutput

        ''' <summary>
        ''' Victim earth station, whose link to the victim satellite carries the wanted signal.
        ''' </summary>
        Public vES As cAssociatedEarthStationData 'Victim ES
        Public vESLocation As Nullable(Of PointF) 'Location of es (if applicable)
        Public vEmiss As cEmissionData 'Emission in victim group
        ''' <summary>
        ''' Interfering earth station, whose transmission toward its own satellite reaches the
        ''' victim satellite off-axis.
        ''' </summary>
        Public iES As cAssociatedEarthStationData 'Interfering ES
        Public iESLocation As Nullable(Of PointF) 'Location of es (if applicable)
        Public iEmiss As cEmissionData 'Emission in interferer group
        Public freq As AssignmentOverlapData 'Overlap between both association emissions
        ''' <summary>
        ''' Link terms for this pair; the lookups below recompute pass and degradation from it on
        ''' every read.
        ''' </summary>
        Public Property Result As Result
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Stores every argument by reference, without copying.
        ''' </summary>
        Public Sub New(ByVal _vES As cAssociatedEarthStationData,
                       ByVal _vESLocation As Nullable(Of PointF),
                       ByVal _vEmiss As cEmissionData,
                       ByVal _iES As cAssociatedEarthStationData,
                       ByVal _iESLocation As Nullable(Of PointF),
                       ByVal _iEmiss As cEmissionData,
                       ByVal _freq As AssignmentOverlapData,
                       ByVal _result As Result)

            vES = _vES
            vESLocation = _vESLocation
            vEmiss = _vEmiss
            iES = _iES
            iESLocation = _iESLocation
            iEmiss = _iEmiss
            freq = _freq
            Me.Result = _result
        End Sub
        ''' <summary>
        ''' Deep copy in the same way as the downlink result, except that the interferer side also
        ''' carries an earth station. Both iES and iEmiss are therefore re-parented onto the cloned
        ''' interferer group. vES and iEmiss each need a three-level Parent chain.
        ''' </summary>
        Public Function Clone() As ResultOutput Implements ResultOutput.Clone
            Dim objClone As New ResultUplink
            objClone.vES = vES.Clone
            objClone.vEmiss = vEmiss.Clone
            'Following is a pain you end up cloning stuff you don't need to and 
            'if there is a big chain its a killer 
            'so we clean up the parents
            Dim vGroupClone = vES.Parent.Clone
            Dim vBeamClone = vES.Parent.Parent.Clone
            Dim vNoticeClone = vES.Parent.Parent.Parent.Clone
            ' The victim earth station and the victim emission point at the same cloned group,
            ' built from the earth station's parent.
            objClone.vES.Parent = vGroupClone
            objClone.vEmiss.Parent = vGroupClone
            vGroupClone.Parent = vBeamClone
            vBeamClone.Parent = vNoticeClone
            'Notice clone doesn't clone the parent, there is nowhere to go from here...

            objClone.iES = iES.Clone
            objClone.iEmiss = iEmiss.Clone
            Dim iGroupClone = iEmiss.Parent.Clone
            Dim iBeamClone = iEmiss.Parent.Parent.Clone
            Dim iNoticeClone = iEmiss.Parent.Parent.Parent.Clone
            ' The interfering earth station is attached to the group cloned from the interfering
            ' emission's parent, not from its own parent.
            objClone.iES.Parent = iGroupClone
            objClone.iEmiss.Parent = iGroupClone
            iGroupClone.Parent = iBeamClone
            iBeamClone.Parent = iNoticeClone
            'Notice clone doesn't clone the parent, there is nowhere to go from here...

            objClone.freq = freq.Clone
            objClone.vESLocation = vESLocation
            objClone.iESLocation = iESLocation
            objClone.Result = Me.Result.Clone
            Return objClone
        End Function
        ''' <summary>
        ''' Same pass rule as the downlink result but with the uplink reference terms; recomputed on
        ''' every read.
        ''' </summary>
        Public ReadOnly Property Pass As Boolean Implements ResultOutput.Pass
            Get
                Return PassLookup(Result)
            End Get
        End Property
        Public ReadOnly Property CoverI As Nullable(Of Single) Implements ResultOutput.CoverI
            Get
                Return CoverILookup(Result)
            End Get
        End Property
        Public ReadOnly Property Degradation As Nullable(Of Single) Implements ResultOutput.Degradation
            Get
                Return DegradationLookup(Result)
            End Get
        End Property
        ''' <summary>
        ''' The pass threshold matches the downlink case: a degradation of at most 0.05.
        ''' </summary>
        Public Shared Function PassLookup(ByVal objResult As Result) As Boolean
            Return DegradationLookup(objResult) <= 0.05
        End Function
        Public Shared Function CoverILookup(ByVal objResult As Result) As Single
            Return objResult.CoverI
        End Function
        Public Shared Function DegradationLookup(ByVal objResult As Result) As Single
            Return ReferenceValueLookup(objResult) - objResult.CoverI
        End Function
        ''' <summary>
        ''' Minimum of the cap, the accepted C/I if present, and C/N plus 9. Example: C/N 18 gives
        ''' 27; a C/I of 26.9 then means a degradation of 0.1 and fails, while a C/I of 27 gives 0
        ''' and passes.
        ''' </summary>
        Public Shared Function ReferenceValueLookup(ByVal objResult As Result) As Single
            Dim dblAnswer As Single = MaxReferenceValue
            Dim objCIAccepted As Nullable(Of Single) = objResult.CIAccepted
            ' The uplink uses a smaller C/N offset than the downlink. Example: C/N 25 gives 34, so
            ' the cap of 30 applies.
            Dim dblCN As Single = objResult.CoverN + 9
            If objCIAccepted.HasValue Then
                Return Math.Min(Math.Min(dblAnswer, objCIAccepted.Value), dblCN)
            Else
                Return Math.Min(dblAnswer, dblCN)
            End If
        End Function
        ''' <summary>
        ''' Upper bound of the uplink reference value.
        ''' </summary>
        Private Shared ReadOnly Property MaxReferenceValue As Single
            Get
                Return CType(30, Single)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Class combining uplink and downlink information to get aggregate results, one for each pair of (downlink/uplink) frequency assignment combinations
    ''' Uses elements from component cResultOutput class
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ResultAggregate
        Implements ResultOutput

        ''' <summary>
        ''' Either link may be Nothing; every property below branches on which links are present and
        ''' passes Nothing for a missing side.
        ''' </summary>
        Public objDown As ResultDownlink
        Public objUp As ResultUplink
        ''' <summary>
        ''' Accepted C/I for the aggregate reference situation. When set it can only lower the
        ''' reference value, never raise it.
        ''' </summary>
        Public AcceptedCI As Nullable(Of Single) = Nothing
        ''' <summary>
        ''' Tolerance that Pass compares degradation against; the constructor always overwrites this
        ''' initial value.
        ''' </summary>
        Public AggTolerance As Single = 0.05
        ''' <summary>
        ''' A null tolerance falls back to 0.05. PerformAggregateDown passes 0.25, or a
        ''' strap-specific tolerance, for strapped pairs.
        ''' </summary>
        Public Sub New(ByVal _objDown As ResultDownlink, _
                       ByVal _objUp As ResultUplink, _
                       ByVal _acceptedCI As Nullable(Of Single), _
                       Optional ByVal _aggTolerance As Nullable(Of Single) = Nothing)
            objDown = _objDown
            objUp = _objUp
            AcceptedCI = _acceptedCI
            If _aggTolerance.HasValue Then
                AggTolerance = _aggTolerance.Value
            Else
                AggTolerance = 0.05
            End If
        End Sub
        ''' <summary>
        ''' Power-summed C/N of whichever links are present; Nothing only when both links are
        ''' missing.
        ''' </summary>
        Public ReadOnly Property CN As Nullable(Of Single)
            Get
                If objDown IsNot Nothing AndAlso objUp IsNot Nothing Then
                    Return CNLookup(objDown.Result.CoverN, objUp.Result.CoverN)
                ElseIf objDown IsNot Nothing Then
                    Return CNLookup(objDown.Result.CoverN, Nothing)
                ElseIf objUp IsNot Nothing Then
                    Return CNLookup(Nothing, objUp.Result.CoverN)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Aggregate C/I, which folds the reference value in as one more interference term; Nothing
        ''' when both links are missing.
        ''' </summary>
        Public ReadOnly Property CI As Nullable(Of Single)
            Get
                If objDown IsNot Nothing AndAlso objUp IsNot Nothing Then
                    Return CILookup(objDown.Result.CoverI, objDown.Result.CoverN, objUp.Result.CoverI, objUp.Result.CoverN, AcceptedCI)
                ElseIf objDown IsNot Nothing Then
                    Return CILookup(objDown.Result.CoverI, objDown.Result.CoverN, Nothing, Nothing, AcceptedCI)
                ElseIf objUp IsNot Nothing Then
                    Return CILookup(Nothing, Nothing, objUp.Result.CoverI, objUp.Result.CoverN, AcceptedCI)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' With no links there is no degradation, and the pair is reported as passing.
        ''' </summary>
        Public ReadOnly Property Pass As Boolean Implements ResultOutput.Pass
            Get
                Dim objDegradation As Nullable(Of Single) = Degradation
                If objDegradation.HasValue Then
                    Return objDegradation.Value <= AggTolerance
                Else
                    Return True
                End If
            End Get
        End Property
        ''' <summary>
        ''' The branches keep DegradationLookup from being called with both sides null, where
        ''' CNLookup and CILookup would throw.
        ''' </summary>
        Public ReadOnly Property Degradation As Nullable(Of Single) Implements ResultOutput.Degradation
            Get
                If objDown IsNot Nothing AndAlso objUp IsNot Nothing Then
                    Return DegradationLookup(objDown.Result.CoverI, objDown.Result.CoverN, objUp.Result.CoverI, objUp.Result.CoverN, AcceptedCI)
                ElseIf objDown IsNot Nothing Then
                    Return DegradationLookup(objDown.Result.CoverI, objDown.Result.CoverN, Nothing, Nothing, AcceptedCI)
                ElseIf objUp IsNot Nothing Then
                    Return DegradationLookup(Nothing, Nothing, objUp.Result.CoverI, objUp.Result.CoverN, AcceptedCI)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' For an aggregate, the interface C/I is the aggregated CI rather than either link's own
        ''' value.
        ''' </summary>
        Public ReadOnly Property CoverI As Nullable(Of Single) Implements ResultOutput.CoverI
            Get
                Return CI
            End Get
        End Property
        ''' <summary>
        ''' Clones each link that is present and rebuilds with the same accepted C/I and tolerance,
        ''' so the clone keeps this AggTolerance instead of reverting to the default.
        ''' </summary>
        Public Function Clone() As ResultOutput Implements ResultOutput.Clone
            Dim down As ResultDownlink = Nothing
            If objDown IsNot Nothing Then
                down = objDown.Clone
            End If
            Dim up As ResultUplink = Nothing
            If objUp IsNot Nothing Then
                up = objUp.Clone
            End If


            Return New ResultAggregate(down, up, AcceptedCI, AggTolerance)
        End Function
        ''' <summary>
        ''' Aggregate function does accumulation in linear power
        ''' </summary>
        ''' <param name="val">List of interfering signals</param>
        ''' <returns>Cumulative effect of all interfering signals</returns>
        Private Shared Function Aggregate(ByVal ParamArray val As Single()) As Single
            ' Converts each dB value to a linear ratio, sums the ratios and converts back.
            ' Example: two terms of 20 give 0.01 + 0.01 = 0.02, and -10·log10(0.02) ≈ 16.99, about
            ' 3 dB below either term.
            Dim dblSum As Double
            For Each sngVal As Single In val
                dblSum += Math.Pow(10, -sngVal / 10)
            Next
            ' An empty argument list leaves the sum at zero, and the logarithm then gives positive
            ' infinity. Every caller here passes at least two values.
            Return -10 * Math.Log10(dblSum)
        End Function
        ''' <summary>
        ''' Upper bound of the aggregate reference value.
        ''' </summary>
        Public Shared ReadOnly Property ReferenceValue As Single
            Get
                Return CType(21, Single)
            End Get
        End Property
        ''' <summary>
        ''' CILookup includes the reference itself as one term, so the aggregated C/I always comes
        ''' out below the reference and this difference is always positive. It only approaches zero
        ''' as the link C/I values grow. Example: downlink C/I 40 alone with reference 21 aggregates
        ''' to 20.946, a degradation of 0.054, which fails a 0.05 tolerance but passes 0.25.
        ''' </summary>
        Public Shared Function DegradationLookup(ByVal dnCI As Nullable(Of Single), _
                                                 ByVal dnCN As Nullable(Of Single), _
                                                 ByVal upCI As Nullable(Of Single), _
                                                 ByVal upCN As Nullable(Of Single), _
                                                 ByVal acceptedCI As Nullable(Of Single)) As Single
            Dim result As Single
            Dim aggCI As Single = CILookup(dnCI, dnCN, upCI, upCN, acceptedCI)
            Dim dblReference As Single = ReferenceValueLookup(dnCN, upCN, acceptedCI)
            result = dblReference - aggCI
            Return result
        End Function
        ''' <summary>
        ''' Smallest of 21, the accepted C/I and the aggregated C/N plus 7. Example: downlink C/N 20
        ''' and uplink C/N 23 combine to about 18.24; plus 7 that is 25.24, so 21 is used.
        ''' </summary>
        Public Shared Function ReferenceValueLookup(ByVal dnCN As Nullable(Of Single), _
                                                 ByVal upCN As Nullable(Of Single), _
                                                 ByVal acceptedCI As Nullable(Of Single)) As Single
            Dim dblAnswer As Single = ReferenceValue
            Dim dblCN As Single = CNLookup(dnCN, upCN) + 7
            If acceptedCI.HasValue Then
                Return Math.Min(Math.Min(dblAnswer, acceptedCI.Value), dblCN)
            Else
                Return Math.Min(dblAnswer, dblCN)
            End If
        End Function
        ''' <summary>
        ''' When both links are present their C/N values combine in linear power; a single link
        ''' passes through unchanged.
        ''' </summary>
        Public Shared Function CNLookup(ByVal dnCN As Nullable(Of Single), _
                                         ByVal upCN As Nullable(Of Single)) As Single
            If dnCN.HasValue AndAlso upCN.HasValue Then
                Return Aggregate(dnCN.Value, upCN.Value)
            ElseIf dnCN.HasValue Then
                Return dnCN.Value
            ElseIf upCN.HasValue Then
                Return upCN.Value
            Else
                ' Reached only when both C/N values are null; ResultAggregate's properties avoid
                ' this by returning Nothing first.
                Throw New Exception("No value for CN found")
            End If
        End Function
        ''' <summary>
        ''' Computes the reference from the C/N values first, then power-sums it with whichever C/I
        ''' values exist. Example: downlink 25, uplink 28 and reference 21 give 0.00316 + 0.00158 +
        ''' 0.00794 = 0.01269, about 18.97 dB, so the degradation is about 2.03.
        ''' </summary>
        Public Shared Function CILookup(ByVal dnCI As Nullable(Of Single), _
                                         ByVal dnCN As Nullable(Of Single), _
                                         ByVal upCI As Nullable(Of Single), _
                                         ByVal upCN As Nullable(Of Single), _
                                         ByVal acceptedCI As Nullable(Of Single)) As Single
            Dim aggCI As Single
            Dim dblReference As Single = ReferenceValueLookup(dnCN, upCN, acceptedCI)
            If dnCI.HasValue AndAlso upCI.HasValue Then
                ' Three-term sum; a missing link simply drops out of the sums below.
                aggCI = Aggregate(dnCI.Value, upCI.Value, dblReference)
            ElseIf dnCI.HasValue Then
                aggCI = Aggregate(dnCI.Value, dblReference)
            ElseIf upCI.HasValue Then
                aggCI = Aggregate(upCI.Value, dblReference)
            Else
                Throw New Exception("No value for CI found")
            End If
            Return aggCI
        End Function
    End Class
    ''' <summary>
    ''' Common surface for the downlink, uplink and aggregate results, so event consumers can read
    ''' pass, degradation and C/I without knowing which kind of result they hold.
    ''' </summary>
    Public Interface ResultOutput
        ReadOnly Property Pass As Boolean
        ReadOnly Property Degradation As Nullable(Of Single)
        ReadOnly Property CoverI As Nullable(Of Single)
        Function Clone() As ResultOutput
    End Interface
    ''' <summary>
    ''' Class for comparison procedures for assignments.
    ''' 2 classes sort by copied scripts to allow future flexibility (different sorting methods).
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class AssignmentOverlapData
        ''' <summary>
        ''' Victim and interferer assignments as found; overlap is their intersection, and the
        ''' comparer below orders by it.
        ''' </summary>
        Public vFreq As Frequency 'Victim Frequency
        Public iFreq As Frequency 'Interference Frequency
        Public overlap As Frequency 'Overlap between above 2 frequencies
        Public Sub New(ByVal _vFreq As Frequency, _
                       ByVal _iFreq As Frequency, _
                       ByVal _overlap As Frequency)
            vFreq = _vFreq
            iFreq = _iFreq
            overlap = _overlap
        End Sub
        ''' <summary>
        ''' Clones all three frequencies, so the copy shares none of them with the original.
        ''' </summary>
        Public Function Clone() As AssignmentOverlapData
            Return New AssignmentOverlapData(vFreq.Clone, iFreq.Clone, overlap.Clone)
        End Function
        ''' <summary>
        ''' This class sorts an array of uplink downlink combinations by increasing bandwidth/assignment using standard Framework Sort command.
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        Public Class FreqOverlapDataSorterByBW
            Implements IComparer(Of AssignmentOverlapData)
            ''' <summary>
            ''' Standard Framework Sort command
            ''' </summary>
            ''' <param name="x">First item</param>
            ''' <param name="y">Second item</param>
            ''' <returns>-1, 0, 1 depending if x is less than, equal to or greater than y</returns>
            Public Function Compare(ByVal x As AssignmentOverlapData, ByVal y As AssignmentOverlapData) As Integer Implements IComparer(Of AssignmentOverlapData).Compare
                ' Orders by overlap bandwidth in kHz first, and falls back to the assigned
                ' frequency in MHz for equal bandwidths. Example: two 36000 kHz overlaps at 11000
                ' and 10900 MHz sort with 10900 first.
                Dim result As Integer = x.overlap.Bandwidth(Frequency.enumType.kHz).CompareTo(y.overlap.Bandwidth(Frequency.enumType.kHz))
                If result = 0 Then
                    ' The tie-break separates equal-bandwidth overlaps by their assigned
                    ' frequency.
                    Return x.overlap.Assigned(Frequency.enumType.MHz).CompareTo(y.overlap.Assigned(Frequency.enumType.MHz))
                Else : Return result
                End If
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Class containing result information
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class Result
        ''' <summary>
        ''' Boltzmann's constant; N multiplies it by the noise temperature before taking the
        ''' logarithm.
        ''' </summary>
        Public Const k As Double = 1.38E-23
        ''' <summary>
        ''' Power spectral density of the wanted emission in dB; C adds both gains to it and
        ''' subtracts the path loss.
        ''' </summary>
        Public vPSD As Single
        Public iPSD As Single
        ''' <summary>
        ''' Noise temperature used by N. PerformDownlink supplies the earth station's value and
        ''' PerformUplink the victim group's.
        ''' </summary>
        Public vNoise As Single
        ''' <summary>
        ''' Each sum adds the transmit and receive gains together, so which gain goes in which slot
        ''' does not change C or I. PerformUplink fills them in the opposite order to
        ''' PerformDownlink and still gets the same totals.
        ''' </summary>
        Public vTransmitGain As Single
        Public vReceiveGain As Single
        Public vPathLength As Single
        Public vFSL As Single

        Public iTransmitGain As Single
        Public iReceiveGain As Single
        Public iPathLength As Single
        Public iFSL As Single

        Public topoAngle As Single
        ''' <summary>
        ''' Accepted C/I passed into the reference lookups, where it can only lower the reference
        ''' value; Nothing leaves it out of the minimum.
        ''' </summary>
        Public CIAccepted As Nullable(Of Single) = Nothing

        Public Sub New()

        End Sub
        ''' <summary>
        ''' The argument order differs from the field order, for example vTransmitGain comes before
        ''' vNoise. Callers must follow this signature, not the field listing.
        ''' </summary>
        Public Sub New(ByVal _vPSD As Single, _
                       ByVal _iPSD As Single,
                       ByVal _vTransmitGain As Single, _
                       ByVal _vNoise As Single, _
                       ByVal _vReceiveGain As Single, _
                       ByVal _vFSL As Single, _
                       ByVal _vPathLength As Single, _
                       ByVal _iTransmitGain As Single, _
                       ByVal _iReceiveGain As Single, _
                       ByVal _iFSL As Single, _
                       ByVal _iPathLength As Single, _
                       ByVal _topoAngle As Single, _
                       ByVal _ciAccepted As Nullable(Of Single))
            vPSD = _vPSD
            iPSD = _iPSD
            vNoise = _vNoise
            vTransmitGain = _vTransmitGain
            vReceiveGain = _vReceiveGain
            vFSL = _vFSL
            iTransmitGain = _iTransmitGain
            iReceiveGain = _iReceiveGain
            iFSL = _iFSL
            'I had to rename Pathlength to VictimPathlength to avoid duplicate in cloning, esp as we clone earthstation first
            'so iPL problem solved, must be carefull of this in future
            vPathLength = _vPathLength
            iPathLength = _iPathLength
            topoAngle = _topoAngle
            Me.CIAccepted = _ciAccepted
        End Sub
        ''' <summary>
        ''' An object initialiser copies every field. All fields are value types or Nullable, so the
        ''' copy is fully independent.
        ''' </summary>
        Public Function Clone() As Result
            Return New Result With {.vPSD = vPSD, _
                                    .vNoise = vNoise, _
                                    .iPSD = iPSD, _
                                    .vTransmitGain = vTransmitGain, _
                                    .vReceiveGain = vReceiveGain, _
                                    .vPathLength = vPathLength, _
                                    .vFSL = vFSL, _
                                    .iTransmitGain = iTransmitGain, _
                                    .iReceiveGain = iReceiveGain, _
                                    .iPathLength = iPathLength, _
                                    .iFSL = iFSL, _
                                    .topoAngle = topoAngle, _
                                    .CIAccepted = CIAccepted}
        End Function
        ''' <summary>
        ''' Wanted carrier in dB: PSD plus both gains minus free-space loss. Example: PSD -50, gains
        ''' 50 and 45, and loss 200 give -155.
        ''' </summary>
        Public ReadOnly Property C As Single
            Get
                Return vPSD + vTransmitGain + vReceiveGain - vFSL
            End Get
        End Property
        ''' <summary>
        ''' Noise density 10·log10(k·T). Example: a temperature of 150 gives 10·log10(2.07e-21) ≈
        ''' -206.8. A zero temperature makes the logarithm negative infinity, and a negative one
        ''' gives NaN.
        ''' </summary>
        Public ReadOnly Property N As Single
            Get
                Return CType(10 * Math.Log10(k * vNoise), Single)
            End Get
        End Property
        ''' <summary>
        ''' Interference mirrors C, using the interferer's PSD, gains and loss.
        ''' </summary>
        Public ReadOnly Property I As Single
            Get
                Return iPSD + iTransmitGain + iReceiveGain - iFSL
            End Get
        End Property
        ''' <summary>
        ''' Example: C of -155 and N of -206.8 give a C/N of about 51.8.
        ''' </summary>
        Public ReadOnly Property CoverN As Single
            Get
                Return C - N
            End Get
        End Property
        Public ReadOnly Property CoverI As Single
            Get
                Return C - I
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Class to combine all cache information across class
    ''' </summary>
    ''' <remarks>
    ''' Note that we don't always recalculate AzEl as incremental changes in one variable always give the same impact in raw numbers, just need to add increments back in
    ''' Similarly sometimes need "truncated" PSDs as only limited number sent to IDWM at a time
    ''' </remarks>
    <Serializable()> _
    Public Class DataCache
        ''' <summary>
        ''' Earth station off-axis gain caches, one per gain method; Retrieve_OffAxisGain picks the
        ''' list according to AssumptionUseESInterpolation.
        ''' </summary>
        Public lstESLookup As New Coordination.CommonDataCache.ESLookupGainList
        Public lstESInterpolate As New Coordination.CommonDataCache.ESInterpolateGainList
        ''' <summary>
        ''' Service-area grids with two beam gains per vertex, built once per service area and beam
        ''' pair by Retrieve_ESGrid2.
        ''' </summary>
        Public lstESGrid2 As New ESGridList2
        Public lstESGridTP As New ESGridListTP
        ''' <summary>
        ''' Satellite antenna gain toward each earth station, filled by Retrieve_ESPoint.
        ''' </summary>
        Public lstESPoint As New ESPointList
        ''' <summary>
        ''' Index of the worst grid vertex per earth station and interfering beam, written by
        ''' PerformDownlinkGrid the first time a pair is scanned.
        ''' </summary>
        Public lstWorstESLocation As New WorstESLocationList
        ''' <summary>
        ''' Worst downlink Result per group, sequence number and frequency; the grid reference
        ''' calculations read it.
        ''' </summary>
        Public lstResultDownlink As New ResultDownlinkList
        ''' <summary>
        ''' Worst uplink and downlink results that the aggregate routines pair up; filled only when
        ''' IncludeAggregate is set.
        ''' </summary>
        Public lstResultStrapUplink As New ResultUplinkStrappedList
        Public lstResultStrapDownlink As New ResultDownlinkStrappedList
        <Serializable()> _
        Public Class ESGridList2
            Inherits List(Of ESGrid2)
            ''' <summary>
            ''' Matches by reference identity, so an equal but separately created service area or
            ''' beam is a cache miss.
            ''' </summary>
            Public Overloads Function Find(ByVal SA As interfaceSpaceStationSA, _
                                           ByVal cBeam As cBeamData, _
                                           ByVal cBeam2 As cBeamData) As ESGrid2
                For Each objGrid In Me
                    If objGrid.cBeam Is cBeam AndAlso objGrid.cBeam2 Is cBeam2 AndAlso objGrid.SA Is SA Then
                        Return objGrid
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable()> _
        Public Class ESGrid2
            Public cBeam As cBeamData
            Public cBeam2 As cBeamData
            Public SA As interfaceSpaceStationSA
            'Change 2019 to reduce resolution of grid
            Public grid As New List(Of PointF) 'Store Lat/Longs for all vertexes in grid
            ''' <summary>
            ''' gain and gain2 stay index-aligned with grid because the constructor adds to all
            ''' three lists only together.
            ''' </summary>
            Public gain As New List(Of Single) 'Corresponding satellite antenna gain
            Public gain2 As New List(Of Single) 'Corresponding satellite antenna gain
            ''' <summary>
            ''' Builds the grid from the service area at the configured resolution and evaluates
            ''' both beams' patterns at every vertex. Only vertices where both gains exist are kept.
            ''' The two blnWanted flags choose the Wanted or Interferer gain type for each beam.
            ''' </summary>
            Public Sub New(ByVal _SA As interfaceSpaceStationSA, _
                           ByVal _cBeam As cBeamData, _
                           ByVal blnWanted As Boolean, _
                           ByVal _cBeam2 As cBeamData, _
                           ByVal blnWanted2 As Boolean, _
                           ByVal ct As CancellationToken)
                cBeam = _cBeam
                cBeam2 = _cBeam2
                SA = _SA
                'Change 2019 to reduce resolution of grid
                Dim tmpGrid = SA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                ' Relies on lstGain returning one entry per grid point, in grid order; the loop
                ' below indexes both gain lists with the grid's index.
                Dim ESgain As List(Of Single?)
                If blnWanted Then
                    ESgain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, tmpGrid, Antenna_SpaceStation.typGain.Wanted, Nothing, ct)
                Else
                    ESgain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, tmpGrid, Antenna_SpaceStation.typGain.Interferer, Nothing, ct)
                End If
                Dim ESgain2 As List(Of Single?)
                If blnWanted2 Then
                    ESgain2 = _cBeam2.Diagrams.antennaCO.lstGain(Nothing, tmpGrid, Antenna_SpaceStation.typGain.Wanted, Nothing, ct)
                Else
                    ESgain2 = _cBeam2.Diagrams.antennaCO.lstGain(Nothing, tmpGrid, Antenna_SpaceStation.typGain.Interferer, Nothing, ct)
                End If
                If tmpGrid IsNot Nothing Then
                    For i = 0 To tmpGrid.Count - 1
                        ' A vertex with a null gain from either beam is dropped, so the cached
                        ' grid can be smaller than the service-area grid.
                        If ESgain(i).HasValue AndAlso ESgain2(i).HasValue Then
                            grid.Add(tmpGrid(i))
                            gain.Add(ESgain(i).Value)
                            gain2.Add(ESgain2(i).Value)
                        End If
                    Next
                End If

            End Sub
        End Class
        <Serializable()> _
        Public Class ESGridListTP
            Inherits List(Of ESGridTP)
            ''' <summary>
            ''' Matches by identity on group and beam.
            ''' </summary>
            Public Overloads Function Find(ByVal saGroup As cGroupData, _
                                           ByVal cBeam As cBeamData) As ESGridTP
                For Each objGrid In Me
                    If objGrid.cBeam Is cBeam AndAlso objGrid.saGroup Is saGroup Then
                        Return objGrid
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable()> _
        Public Class ESGridTP
            Public cBeam As cBeamData
            Public saGroup As cGroupData
            Public grid As New List(Of PointF) 'Store Lat/Longs for all vertexes in grid
            Public gain As New List(Of Single) 'Corresponding satellite antenna gain
            ''' <summary>
            ''' Uses the group's test points that have a location as the grid and keeps those where
            ''' the beam gain exists. The points are stored sorted by gain, highest first.
            ''' </summary>
            Public Sub New(ByVal _saGroup As cGroupData, _
                           ByVal _cBeam As cBeamData, _
                           ByVal blnWanted As Boolean)
                cBeam = _cBeam
                saGroup = _saGroup
                'Here we use the test point locations of the group
                Dim tmpGrid As New List(Of PointF)
                ' Only TestPoint stations with a location contribute; other station types are
                ' skipped without a message.
                If saGroup.AssociatedEarthStations IsNot Nothing Then
                    For Each objES In saGroup.AssociatedEarthStations
                        Select Case objES.Type
                            Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                                If objES.Location.HasValue Then
                                    tmpGrid.Add(objES.Location.Value)
                                End If
                        End Select
                    Next
                End If
                Dim ESgain As List(Of Single?)
                If blnWanted Then
                    ESgain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, tmpGrid, Antenna_SpaceStation.typGain.Wanted)
                Else
                    ESgain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, tmpGrid, Antenna_SpaceStation.typGain.Interferer)
                End If
                If tmpGrid IsNot Nothing Then
                    For i = 0 To tmpGrid.Count - 1
                        If ESgain(i).HasValue Then
                            grid.Add(tmpGrid(i))
                            gain.Add(ESgain(i).Value)
                        End If
                    Next
                End If
                ' Array.Sort orders the gains ascending and moves the points along with them; the
                ' reverse copy below turns this into descending order. Example: gains 3, 9, 5 end
                ' up stored as 9, 5, 3, each with its own point.
                Dim GridArr() As PointF = grid.ToArray
                Dim gainArr() As Single = gain.ToArray
                Array.Sort(gainArr, GridArr)
                grid.Clear()
                gain.Clear()
                For idx = GridArr.Count - 1 To 0 Step -1
                    grid.Add(GridArr(idx))
                    gain.Add(gainArr(idx))
                Next

            End Sub
        End Class
        <Serializable()> _
        Public Class ESPointList
            Inherits List(Of ESPoint)
            ''' <summary>
            ''' The cache key is earth station, beam and gain type, so a station seen as both wanted
            ''' and interferer gets two entries.
            ''' </summary>
            Public Overloads Function Find(ByVal ES As cAssociatedEarthStationData, _
                                           ByVal Beam As cBeamData, _
                                           ByVal typGain As Antenna_SpaceStation.typGain) As ESPoint
                For Each objESPoint In Me
                    If objESPoint.ES Is ES AndAlso objESPoint.Beam Is Beam AndAlso objESPoint.typGain = typGain Then
                        Return objESPoint
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable()> _
        Public Class ESPoint
            Public ES As cAssociatedEarthStationData
            Public Beam As cBeamData
            Public typGain As Antenna_SpaceStation.typGain
            Public gain As Nullable(Of Single)
            ''' <summary>
            ''' Evaluates the beam pattern once at the station's location. The station must have a
            ''' location, and every caller checks this before creating a point.
            ''' </summary>
            Public Sub New(ByVal _es As cAssociatedEarthStationData, _
                           ByVal cBeam As cBeamData, _
                           ByVal _typGain As Antenna_SpaceStation.typGain)
                ES = _es
                Beam = cBeam
                typGain = _typGain
                ' gain stays Nothing when the pattern yields no value there; callers treat that as
                ' having no gain at the point.
                gain = cBeam.Diagrams.antennaCO.Gain(Nothing, _es.Location.Value, typGain)
            End Sub
        End Class
        <Serializable()> _
        Public Class ResultUplinkStrappedList
            Inherits List(Of ResultUplinkStrappedData)
            ''' <summary>
            ''' A lifted comparison with a null grpID yields Nothing, which If treats as false. A
            ''' group without an id therefore never matches, and each Add for it appends a new
            ''' entry.
            ''' </summary>
            Public Overloads Function Find(ByVal grpID As Nullable(Of Integer), ByVal seqNo As Nullable(Of Integer), ByVal freq As Single) As ResultUplinkStrappedData
                For Each objData In Me
                    If objData.grpID = grpID AndAlso objData.seqNo = seqNo AndAlso objData.freq = freq Then
                        Return objData
                    End If
                Next
                Return Nothing
            End Function
            ''' <summary>
            ''' Collects every sequence number for this group and frequency, then returns the entry
            ''' with the lowest C/I; Nothing when none match.
            ''' </summary>
            Public Overloads Function Find(ByVal grpID As Nullable(Of Integer), ByVal freq As Single) As ResultUplinkStrappedData
                Dim lstData As New List(Of ResultUplinkStrappedData)
                For Each objData In Me
                    If objData.grpID = grpID AndAlso objData.freq = freq Then
                        lstData.Add(objData)
                    End If
                Next
                'Now find best CI option, i.e. worse C/I situation (it's best because the more agregated rows the more lines generated)
                Dim objBest As ResultUplinkStrappedData = Nothing
                ' The strict greater-than keeps the first entry on ties. Example: C/I values 22,
                ' 19, 19 return the first 19.
                For Each objData In lstData
                    If objBest Is Nothing OrElse objBest.data.Result.CoverI > objData.data.Result.CoverI Then
                        objBest = objData
                    End If
                Next
                Return objBest
            End Function
            ''' <summary>
            ''' Keeps one entry per group, sequence number and frequency, and replaces its data only
            ''' when the new C/I is lower. The key does not include the interferer, so the entry
            ''' ends up holding the worst case across all interferers run so far.
            ''' </summary>
            Public Overloads Function Add(ByVal grpID As Nullable(Of Integer), ByVal seqNo As Integer, ByVal freq As Single, ByVal data As ResultUplink) As ResultUplinkStrappedData
                Dim objLookup = Find(grpID, seqNo, freq)
                If objLookup Is Nothing Then
                    objLookup = New ResultUplinkStrappedData(grpID, seqNo, freq, data)
                    MyBase.Add(objLookup)
                    Return objLookup
                Else
                    ' Example: a stored C/I of 25 is replaced by a new 22, while a new 27 leaves
                    ' 25 in place.
                    If objLookup.data.Result.CoverI > data.Result.CoverI Then
                        objLookup.data = data
                    End If
                    Return objLookup
                End If
            End Function
        End Class
        <Serializable()> _
        Public Class ResultUplinkStrappedData
            Public grpID As Nullable(Of Integer)
            Public seqNo As Integer
            Public freq As Single
            Public data As ResultUplink
            Public Sub New(ByVal _grpID As Nullable(Of Integer), ByVal _seqNo As Integer, ByVal _freq As Single, ByVal _data As ResultUplink)
                grpID = _grpID
                seqNo = _seqNo
                freq = _freq
                data = _data
            End Sub
        End Class
        <Serializable()> _
        Public Class ResultDownlinkStrappedList
            Inherits List(Of ResultDownlinkStrappedData)
            ''' <summary>
            ''' Same key as the uplink list: group id, sequence number and frequency value.
            ''' </summary>
            Public Overloads Function Find(ByVal grpID As Nullable(Of Integer), ByVal seqNo As Integer, ByVal freq As Single) As ResultDownlinkStrappedData
                For Each objData In Me
                    If objData.grpID = grpID AndAlso objData.seqNo = seqNo AndAlso objData.freq = freq Then
                        Return objData
                    End If
                Next
                Return Nothing
            End Function
            ''' <summary>
            ''' Same keep-the-lowest-C/I rule as the uplink list.
            ''' </summary>
            Public Overloads Function Add(ByVal grpID As Nullable(Of Integer), ByVal seqNo As Integer, ByVal freq As Single, ByVal data As ResultDownlink) As ResultDownlinkStrappedData
                Dim objLookup = Find(grpID, seqNo, freq)
                If objLookup Is Nothing Then
                    objLookup = New ResultDownlinkStrappedData(grpID, seqNo, freq, data)
                    MyBase.Add(objLookup)
                    Return objLookup
                Else
                    If objLookup.data.Result.CoverI > data.Result.CoverI Then
                        objLookup.data = data
                    End If
                    Return objLookup
                End If
            End Function
        End Class
        <Serializable()> _
        Public Class ResultDownlinkStrappedData
            Public grpID As Nullable(Of Integer)
            Public seqNo As Integer
            Public freq As Single
            Public data As ResultDownlink
            Public Sub New(ByVal _grpID As Nullable(Of Integer), ByVal _seqNo As Integer, ByVal _freq As Single, ByVal _data As ResultDownlink)
                grpID = _grpID
                seqNo = _seqNo
                freq = _freq
                data = _data
            End Sub
        End Class
        <Serializable()> _
        Public Class ResultDownlinkList
            Inherits List(Of ResultDownlinkData)
            ''' <summary>
            ''' Lookup used by the grid reference calculations, with the test point's 1-based
            ''' sequence number.
            ''' </summary>
            Public Overloads Function Find(ByVal grpID As Nullable(Of Integer), ByVal seqNo As Integer, ByVal freq As Single) As ResultDownlinkData
                For Each objData In Me
                    If objData.grpID = grpID AndAlso objData.seqNo = seqNo AndAlso objData.freq = freq Then
                        Return objData
                    End If
                Next
                Return Nothing
            End Function
            ''' <summary>
            ''' Stores bare Result objects rather than ResultDownlink, keeping the lowest C/I per
            ''' key.
            ''' </summary>
            Public Overloads Function Add(ByVal grpID As Nullable(Of Integer), ByVal seqNo As Integer, ByVal freq As Single, ByVal data As Result) As ResultDownlinkData
                Dim objLookup = Find(grpID, seqNo, freq)
                If objLookup Is Nothing Then
                    objLookup = New ResultDownlinkData(grpID, seqNo, freq, data)
                    MyBase.Add(objLookup)
                    Return objLookup
                Else
                    If objLookup.data.CoverI > data.CoverI Then
                        objLookup.data = data
                    End If
                    Return objLookup
                End If
            End Function
        End Class
        <Serializable()> _
        Public Class ResultDownlinkData
            Public grpID As Nullable(Of Integer)
            Public seqNo As Nullable(Of Integer)
            Public freq As Single
            Public data As Result
            Public Sub New(ByVal _grpID As Nullable(Of Integer), ByVal _seqNo As Nullable(Of Integer), ByVal _freq As Single, ByVal _data As Result)
                grpID = _grpID
                seqNo = _seqNo
                freq = _freq
                data = _data
            End Sub
        End Class
        <Serializable()> _
        Public Class WorstESLocationList
            Inherits List(Of WorstESLocation)
            ''' <summary>
            ''' The key ignores frequency, so the worst vertex found for the first assignment
            ''' scanned is reused for later ones.
            ''' </summary>
            Public Overloads Function Find(ByVal ES As cAssociatedEarthStationData, _
                                           ByVal Beam As cBeamData) As WorstESLocation
                For Each objESPoint In Me
                    If objESPoint.ES Is ES AndAlso objESPoint.Beam Is Beam Then
                        Return objESPoint
                    End If
                Next
                Return Nothing
            End Function
        End Class
        <Serializable()> _
        Public Class WorstESLocation
            Public ES As cAssociatedEarthStationData
            Public Beam As cBeamData
            ''' <summary>
            ''' Index into the matching ESGrid2 lists. PerformDownlinkGrid reads it with .Value, and
            ''' it is only ever added with a value.
            ''' </summary>
            Public pointIndex As Nullable(Of Integer)
            Public Sub New(ByVal _ES As cAssociatedEarthStationData, _
                           ByVal _Beam As cBeamData, _
                           ByVal _pointIndex As Nullable(Of Integer))
                ES = _ES
                Beam = _Beam
                pointIndex = _pointIndex
            End Sub
        End Class

    End Class
#Region "Events"
    ''' <summary>
    ''' Standard class ResultEventArgs which inherits from System.EventArgs
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class ResultEventArgs
        Inherits System.EventArgs
        ''' <summary>
        ''' Carries any ResultOutput; the concrete type tells downlink, uplink and aggregate results
        ''' apart.
        ''' </summary>
        Public Property Result As ResultOutput       'General Result
        Public Property Prov As Space_Coordination_Provision     'SpaceStation Provision identifier
        Public Sub New(ByVal _result As ResultOutput, ByVal _prov As Space_Coordination_Provision)
            Result = _result
            Prov = _prov
        End Sub
    End Class
    ''' <summary>
    ''' NonSerialized keeps subscribers out of the serialised object.
    ''' </summary>
    <NonSerialized()> _
    Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> _
    Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> _
    Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)
    <NonSerialized()> _
    Public Event PerformedCalculation_Downlink As System.EventHandler(Of ResultEventArgs)
    <NonSerialized()> _
    Public Event PerformedCalculation_Uplink As System.EventHandler(Of ResultEventArgs)
    <NonSerialized()> _
    Public Event PerformedCalculation_Aggregate As System.EventHandler(Of ResultEventArgs)
#End Region
    ''' <summary>
    ''' Include individual uplink frequency assignment combinations
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IncludeUplink As Boolean = True
    ''' <summary>
    ''' Include individual downlink frequency assignment combinations
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IncludeDownlink As Boolean = True
    ''' <summary>
    ''' Enables the service-area grid scan in Run. Grid results are raised through the downlink
    ''' event even when IncludeDownlink is off.
    ''' </summary>
    Public Property IncludeDownlinkGrid As Boolean = True
    ''' <summary>
    ''' Aggregate up and downlink frequency assignment combinations
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IncludeAggregate As Boolean = True
    ''' <summary>
    ''' Use the BR International Frequency Master Register priorities as per Appendix 5 International Resolutions, or separations as per Annex 4 to Appendix 30B?
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UsePriority As Boolean = True
    ''' <summary>
    ''' When true, victim groups failing CommonRoutines.ConformsWithRR are skipped in both passes.
    ''' </summary>
    Public Property UseVictimConformityWithRR As Boolean = True
    ''' <summary>
    ''' The same filter, applied to interferer groups.
    ''' </summary>
    Public Property UseInterfererConformityWithRR As Boolean = True

    ''' <summary>
    ''' Passed to every ResultDownlink, and chooses CalculateRefSitSE_Grid2 over Grid1 for grid
    ''' points.
    ''' </summary>
    Public Property AssumptionUseCR355ROP As Boolean = True
    ''' <summary>
    ''' Chooses the interpolation gain cache over the lookup cache in Retrieve_OffAxisGain.
    ''' </summary>
    Public Property AssumptionUseESInterpolation As Boolean = False

    ''' <summary>
    ''' Band lists used to classify an overlap: the C-band list has two ranges and the Ku list
    ''' three, and C-band is tested first.
    ''' </summary>
    <NonSerialized()> _
    Private AP30B_CBAND As New Frequencies(New List(Of Frequency) From {New Frequency(4500000000, 4800000000), New Frequency(6725000000, 7025000000)}, True, 0)
    <NonSerialized()> _
    Private AP30B_KUBAND As New Frequencies(New List(Of Frequency) From {New Frequency(10700000000, 10950000000), New Frequency(11200000000, 11450000000), New Frequency(12750000000, 13250000000)}, True, 0)
    ''' <summary>
    ''' Limits compared against the orbital separation. The notice-level gate uses the larger limit;
    ''' the group-level gate uses the one for the band found.
    ''' </summary>
    <NonSerialized()> _
    Const ORB_SEP_C As Single = 7.0
    <NonSerialized()> _
    Const ORB_SEP_Ku As Single = 6.0

    ''' <summary>
    ''' NonSerialized, so it is Nothing after deserialisation; Retrieve_ESPoint and Retrieve_ESGrid2
    ''' recreate it on demand.
    ''' </summary>
    <NonSerialized()> _
    Private Data As New DataCache
    ''' <summary>
    ''' Set by the public Run; until then it is the default token, which never signals cancellation.
    ''' </summary>
    <NonSerialized()> _
    Private ct As CancellationToken
    <NonSerialized()> _
    Private objProgress As IProgress(Of ProgressEventArgs)
    ''' <summary>
    ''' Main run routine for space station to space station internal coordination
    ''' </summary>
    ''' <returns>Success (True)</returns>
    ''' <remarks>This routine reports progress through the supplied progress object</remarks>
    Public Function Run(ByVal vNotices As List(Of cNoticeData), _
                        ByVal iNotices As List(Of cNoticeData), _
                        ByVal _objProgress As IProgress(Of ProgressEventArgs), _
                        ByVal _ct As System.Threading.CancellationToken) As Boolean
        ' Stores the token and progress sink in fields, so the private routines can use them
        ' without extra parameters.
        ct = _ct
        objProgress = _objProgress
        ' Number of notice pairs. When it is zero the loops never run, so the divisions below
        ' never see a zero total.
        Dim intTotal As Integer = vNotices.Count * iNotices.Count
        Dim intReported As Integer = 0
        For Each vNotice In vNotices
            For Each iNotice In iNotices
                If objProgress IsNot Nothing Then
                    ' The / operator is floating division in VB, so progress is fractional.
                    ' Example: with 10 pairs, the fourth pair (three done) reports 30%.
                    objProgress.Report(New ProgressEventArgs(100 * intReported / intTotal, "Calculating: " & vNotice.ToString & " vs. " & iNotice.ToString))
                End If
                ' Gives each pair its share of the progress range; in the same example, the fourth
                ' pair maps its steps into 30–40%.
                Run(vNotice, iNotice, 100 * intReported / intTotal, 100 * (intReported + 1) / intTotal)
                ' Checked after each pair, so cancellation stops between pairs as well as inside
                ' them.
                ct.ThrowIfCancellationRequested()
                intReported += 1
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Replaces all caches at once, including the stored results the aggregate pass reads. Call it
    ''' between runs whose results should not mix.
    ''' </summary>
    Public Sub ClearCache()
        Data = New DataCache
    End Sub

    ''' <summary>
    ''' These overridable raisers let a subclass intercept messages before the events fire.
    ''' </summary>
    Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent ErrorOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent WarningOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)
        RaiseEvent MessageOccurred(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_Downlink(ByVal e As ResultEventArgs)
        RaiseEvent PerformedCalculation_Downlink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_Uplink(ByVal e As ResultEventArgs)
        RaiseEvent PerformedCalculation_Uplink(Me, e)
    End Sub
    Protected Overridable Sub OnPerformedCalculation_Aggregate(ByVal e As ResultEventArgs)
        RaiseEvent PerformedCalculation_Aggregate(Me, e)
    End Sub
    ''' <summary>
    ''' Handles one notice pair. Both notices must be geostationary and both must have notification
    ''' reason P, and the orbital separation is checked against the larger band limit. It then runs
    ''' the per-link pass over all beam pairs, followed by the aggregate pass. A pair that is not
    ''' both geostationary produces no message.
    ''' </summary>
    Private Sub Run(ByVal vNotice As cNoticeData, ByVal iNotice As cNoticeData, _
                    ByVal dblProgressStart As Double, ByVal dblProgressStop As Double)
        ' One progress step per beam pair per pass. Example: 3 victim beams by 4 interferer beams
        ' give 12 steps, or 24 with IncludeAggregate.
        Dim intTotal As Integer = vNotice.Beams.Count * iNotice.Beams.Count
        If IncludeDownlink OrElse IncludeDownlinkGrid OrElse IncludeUplink OrElse IncludeAggregate Then
            If IncludeAggregate Then
                intTotal *= 2
            End If
        End If
        Dim intReported As Integer = 0
        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
            If vNotice.NotificationReason = NoticeData.typNotificationReason.P AndAlso iNotice.NotificationReason = NoticeData.typNotificationReason.P Then
                ' Computed once per notice pair and passed down, so the group routines do not
                ' recompute it.
                Dim geoAngle As Nullable(Of Single) = vNotice.CalculateOrbitalSeparation(iNotice)
                If geoAngle.HasValue Then
                    ' Coarse gate using the larger limit, 7. The group routines apply the
                    ' band-specific limit once the overlap band is known.
                    If geoAngle.Value <= Math.Max(ORB_SEP_C, ORB_SEP_Ku) Then
                        If IncludeDownlink OrElse IncludeDownlinkGrid OrElse IncludeUplink OrElse IncludeAggregate Then
                            ' First pass: individual downlink, uplink and grid results. It also
                            ' fills the strapped result lists, so it must finish for every beam
                            ' pair before the aggregate pass starts.
                            For Each vBeam In vNotice.Beams
                                For Each iBeam In iNotice.Beams
                                    If objProgress IsNot Nothing Then
                                        objProgress.Report(New ProgressEventArgs(dblProgressStart + (intReported / intTotal * (dblProgressStop - dblProgressStart)), ""))
                                    End If
                                    ' A cheap beam-level overlap test before iterating over
                                    ' groups.
                                    If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                        For Each vGroup In vBeam.Groups
                                            If (Not UseVictimConformityWithRR) OrElse CommonRoutines.ConformsWithRR(vGroup) Then
                                                For Each iGroup In iBeam.Groups
                                                    If (Not UseInterfererConformityWithRR) OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                                        ' With UsePriority false every group pair is
                                                        ' calculated; otherwise only pairs for which
                                                        ' CommonRoutines.HasPriority(vGroup, iGroup) is
                                                        ' true.
                                                        If (Not UsePriority) OrElse CommonRoutines.HasPriority(vGroup, iGroup) Then
                                                            ' An empty intersection skips the pair without a
                                                            ' warning.
                                                            Dim assoverlap = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If assoverlap.Data.Count > 0 Then
                                                                ' Passing the separation and the intersection spares
                                                                ' the group routine from recomputing them; the
                                                                ' assignment overlap list is generated there.
                                                                Run(vGroup, iGroup, geoAngle.Value, assoverlap)
                                                                ct.ThrowIfCancellationRequested()
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                    ct.ThrowIfCancellationRequested()
                                    intReported += 1
                                Next
                            Next
                        End If
                        ' Second pass: repeats the same filters, then hands each pair to the
                        ' aggregate routine that matches the victim beam's direction.
                        If IncludeAggregate Then
                            For Each vBeam In vNotice.Beams
                                For Each iBeam In iNotice.Beams
                                    If objProgress IsNot Nothing Then
                                        objProgress.Report(New ProgressEventArgs(dblProgressStart + (intReported / intTotal * (dblProgressStop - dblProgressStart)), ""))
                                    End If
                                    If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                                        For Each vGroup In vBeam.Groups
                                            If (Not UseVictimConformityWithRR) OrElse CommonRoutines.ConformsWithRR(vGroup) Then
                                                For Each iGroup In iBeam.Groups
                                                    If (Not UseInterfererConformityWithRR) OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                                        If (Not UsePriority) OrElse CommonRoutines.HasPriority(vGroup, iGroup) Then
                                                            Dim assoverlap = vGroup.Freq.Intersect(iGroup.Freq)
                                                            If assoverlap.Data.Count > 0 Then
                                                                ' Downlink victims aggregate together with their
                                                                ' strapped uplinks; uplink victims produce output
                                                                ' only when they have no straps.
                                                                If vBeam.Direction = FilingData.BeamData.typEmissionDirection.Downlink Then
                                                                    PerformAggregateDown(vGroup, iGroup, geoAngle.Value, assoverlap)
                                                                ElseIf vBeam.Direction = FilingData.BeamData.typEmissionDirection.Uplink Then
                                                                    PerformAggregateUplink(vGroup, iGroup, geoAngle.Value, assoverlap)
                                                                End If
                                                                ct.ThrowIfCancellationRequested()
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                    ct.ThrowIfCancellationRequested()
                                    intReported += 1
                                Next
                            Next
                        End If
                    End If
                Else
                    ' The separation could not be computed, so none of the beam pairs are
                    ' examined.
                    OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Unable to calculate orbital anglular separation."))
                End If
            Else
                ' Reported per side: notification filings get a message, and other non-P reasons
                ' get an error.
                If vNotice.NotificationReason <> NoticeData.typNotificationReason.P Then
                    If vNotice.NotificationReason = NoticeData.typNotificationReason.N Then
                        OnMessageOccurred(New InterfaceDataEventArgs(vNotice, "Appendix 30B Annex 4 cannot be run using notification filings."))
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Notice is not Appendix 30B."))
                    End If
                End If
                If iNotice.NotificationReason <> NoticeData.typNotificationReason.P Then
                    If iNotice.NotificationReason = NoticeData.typNotificationReason.N Then
                        OnMessageOccurred(New InterfaceDataEventArgs(iNotice, "Appendix 30B Annex 4 cannot be run using notification filings."))
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(iNotice, "Notice is not Appendix 30B."))
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles one group pair. A missing orbital separation, intersection or assignment list is
    ''' computed here, so the routine can be called with just the two groups. It picks the band and
    ''' its separation limit and checks both antenna diagrams. It then loops the assignment overlaps
    ''' through PerformUplink or PerformDownlink, stopping at the first call that returns False.
    ''' </summary>
    Private Sub Run(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, _
                    Optional ByVal orbSep As Nullable(Of Single) = Nothing, _
                    Optional ByVal overlap As Frequencies = Nothing, _
                    Optional ByVal lstFreq As List(Of AssignmentOverlapData) = Nothing)

        ' Parent.Parent is the notice, since a group's parent is its beam.
        If Not orbSep.HasValue Then
            orbSep = vGroup.Parent.Parent.CalculateOrbitalSeparation(iGroup.Parent.Parent)
        End If
        If overlap Is Nothing Then
            overlap = vGroup.Freq.Intersect(iGroup.Freq)
        End If
        ' Holds every victim/interferer assignment pair that overlaps; an empty list means nothing
        ' is calculated.
        If lstFreq Is Nothing Then
            lstFreq = GenerateAssignmentOverlapList(vGroup, iGroup)
        End If
        ' An empty assignment list means there is no assignment-level overlap, and nothing further
        ' happens here.
        If orbSep.HasValue AndAlso overlap IsNot Nothing AndAlso lstFreq.Count > 0 Then
            If overlap IsNot Nothing Then
                Dim CAT As Nullable(Of Single) = Nothing
                Dim CBand As Boolean = False
                ' C-band wins when an overlap touches both bands. Example: a separation of 6.5
                ' passes the C-band limit of 7 but would fail the Ku limit of 6.
                If overlap.IsOverlap(AP30B_CBAND) Then
                    CAT = ORB_SEP_C : CBand = True
                ElseIf overlap.IsOverlap(AP30B_KUBAND) Then
                    CAT = ORB_SEP_Ku : CBand = False
                End If
                'Earlier only greater than ORB_SEP_C, which was wrong
                If CAT.HasValue AndAlso orbSep.Value <= CAT.Value Then
                    'We may not generate AP30B#6.1 but we may generate AP30B#6.17
                    Select Case vGroup.Parent.Direction
                        ' Uplink victims are paired only with uplink interferers; an uplink victim
                        ' with a downlink interferer falls through with no result.
                        Case FilingData.BeamData.typEmissionDirection.Uplink

                            Select Case iGroup.Parent.Direction
                                Case FilingData.BeamData.typEmissionDirection.Uplink
                                    'Perform uplink only
                                    If IncludeUplink OrElse IncludeAggregate Then
                                        Dim blnCannotProceed As Boolean = False
                                        Dim errmsg As String = ""
                                        ' A non-empty string from the diagram test is an error
                                        ' message. Both diagrams are tested, so both problems are
                                        ' reported before giving up.
                                        errmsg = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(vGroup.Parent.Diagrams)
                                        If errmsg <> "" Then
                                            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, errmsg))
                                            blnCannotProceed = True
                                        End If
                                        errmsg = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iGroup.Parent.Diagrams)
                                        If errmsg <> "" Then
                                            OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, errmsg))
                                            blnCannotProceed = True
                                        End If
                                        ' Condition 1 selects the uplink provision code from
                                        ' AP30B_Provision.
                                        Dim Prov As New Space_Coordination_Provision(AP30B_Provision(vGroup.Parent.Parent, iGroup.Parent.Parent, CBand, 1))
                                        If Not blnCannotProceed Then
                                            Dim cont = True
                                            ' A False return means a value needed for every
                                            ' assignment is missing, such as a gain, a noise value
                                            ' or an emission PSD, so the remaining overlaps are
                                            ' skipped.
                                            For Each objOver In lstFreq
                                                cont = PerformUplink(vGroup, iGroup, objOver, Prov, orbSep.Value)
                                                ct.ThrowIfCancellationRequested()
                                                If Not cont Then
                                                    Exit For
                                                End If
                                            Next

                                        End If
                                    End If
                            End Select
                        Case FilingData.BeamData.typEmissionDirection.Downlink

                            Select Case iGroup.Parent.Direction
                                Case FilingData.BeamData.typEmissionDirection.Uplink
                                    ' A downlink victim with an uplink interferer is not
                                    ' calculated.
                                    Exit Sub
                                Case FilingData.BeamData.typEmissionDirection.Downlink
                                    If IncludeDownlink OrElse IncludeDownlinkGrid OrElse IncludeAggregate Then
                                        Dim blnCannotProceed As Boolean = False
                                        Dim errmsg As String = ""
                                        errmsg = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(vGroup.Parent.Diagrams)
                                        If errmsg <> "" Then
                                            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, errmsg))
                                            blnCannotProceed = True
                                        End If
                                        errmsg = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iGroup.Parent.Diagrams)
                                        If errmsg <> "" Then
                                            OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, errmsg))
                                            blnCannotProceed = True
                                        End If
                                        ' Condition 2 selects the downlink provision code.
                                        Dim Prov As New Space_Coordination_Provision(AP30B_Provision(vGroup.Parent.Parent, iGroup.Parent.Parent, CBand, 2))
                                        If Not blnCannotProceed Then
                                            Dim cont As Boolean = True
                                            ' Must complete for all overlaps before the grid loop,
                                            ' because grid vertices take their reference values
                                            ' from the test-point results stored by
                                            ' PerformDownlink.
                                            For Each objOver In lstFreq
                                                cont = PerformDownlink(vGroup, iGroup, objOver, Prov, orbSep.Value)
                                                ct.ThrowIfCancellationRequested()
                                                If Not cont Then
                                                    Exit For
                                                End If
                                            Next
                                            If IncludeDownlinkGrid Then
                                                If vGroup.SANumber.HasValue Then
                                                    Dim tmpSA As interfaceSpaceStationSA = Nothing
                                                    If vGroup.Parent.Diagrams IsNot Nothing Then
                                                        ' This lookup only confirms that a service area
                                                        ' exists; Retrieve_ESGrid2 looks it up again when it
                                                        ' builds the grid.
                                                        tmpSA = vGroup.Parent.Diagrams.FindSA(vGroup.SANumber.Value, True)
                                                    End If
                                                    If tmpSA Is Nothing Then
                                                        OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "No Service Area found associated with this group."))
                                                        blnCannotProceed = True
                                                        Exit Sub
                                                    Else
                                                        If Not blnCannotProceed Then
                                                            If cont Then
                                                                ' The grid scan runs only if the test-point loop
                                                                ' finished without a False return.
                                                                For Each objOver In lstFreq
                                                                    cont = PerformDownlinkGrid(vGroup, iGroup, objOver, Prov, orbSep.Value)
                                                                    ct.ThrowIfCancellationRequested()
                                                                    If Not cont Then
                                                                        Exit Sub
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                            End Select
                    End Select
                End If
            Else
                OnWarningOccurred(New InterfaceDataEventArgs(vGroup, "No frequency overlap between groups."))
            End If
        Else
            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent.Parent, "Unable to calculate geocentric angular separation."))
        End If
    End Sub
    ''' <summary>
    ''' Computes downlink C/I at each test point of the victim group. The wanted carrier comes from
    ''' the victim satellite. The interference comes from the interfering satellite, received
    ''' through the station's off-axis gain at the topocentric angle between the two satellites.
    ''' Per-station data problems raise an error and move on to the next station. A missing
    ''' satellite gain, separation or emission PSD returns False, so the caller stops.
    ''' </summary>
    Private Function PerformDownlink(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal assFreq As AssignmentOverlapData, ByVal prov As Space_Coordination_Provision, _
                                   Optional ByVal geoAngle As Nullable(Of Single) = Nothing) As Boolean
        ' The overlap's assigned frequency in MHz, used for both free-space losses.
        Dim vFreq As Single = CType(assFreq.overlap.Assigned(Frequency.enumType.MHz), Single) 'Frequency in MHz
        If Not geoAngle.HasValue Then
            geoAngle = vGroup.Parent.Parent.CalculateOrbitalSeparation(iGroup.Parent.Parent)
        End If
        If geoAngle.HasValue Then
            If vGroup.Parent.Gain.HasValue Then
                If iGroup.Parent.Gain.HasValue Then
                    ' iESct is 1-based and becomes the sequence-number key of the stored results;
                    ' the aggregate and grid lookups use the same numbering.
                    For iESct = 1 To vGroup.AssociatedEarthStations.Count 'Loop through possible earth station locations in group
                        Dim objGroupES = vGroup.AssociatedEarthStations(iESct - 1)
                        If objGroupES.Type = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint Then
                            If objGroupES.Location.HasValue Then
                                If objGroupES.CoAntenna IsNot Nothing AndAlso objGroupES.CoAntenna.GainMax.HasValue Then
                                    Dim ESGainMax As Single = objGroupES.CoAntenna.GainMax.Value
                                    If objGroupES.Noise.HasValue Then

                                        ' Cached per station, beam and gain type, so repeated
                                        ' frequency assignments reuse one pattern evaluation.
                                        Dim objESvictimWanted = Retrieve_ESPoint(objGroupES, vGroup.Parent, typGain.Wanted)
                                        Dim objESinterfererInterferer As Appendix30B_Annex4.DataCache.ESPoint
                                        If objESvictimWanted IsNot Nothing AndAlso objESvictimWanted.gain.HasValue Then
                                            ' The victim beam's Gain value plus the pattern gain
                                            ' at the test point, used as the carrier's transmit
                                            ' term.
                                            Dim EIRP As Single = vGroup.Parent.Gain.Value + objESvictimWanted.gain.Value
                                            objESinterfererInterferer = Retrieve_ESPoint(objGroupES, iGroup.Parent, typGain.Interferer)
                                            If objESinterfererInterferer IsNot Nothing AndAlso objESinterfererInterferer.gain.HasValue Then
                                                Dim EIRP2 As Single = iGroup.Parent.Gain.Value + objESinterfererInterferer.gain.Value
                                                ' Distances from the test point to each satellite's
                                                ' orbital position; both notices must have an
                                                ' orbital position.
                                                Dim dist1 = CommonRoutines.DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, objGroupES.Location.Value)
                                                Dim dist2 = CommonRoutines.DistanceEStoSat(iGroup.Parent.Parent.OrbitalPosition.Value, objGroupES.Location.Value)
                                                ' The angle at the earth station between the two
                                                ' satellites, derived from the two distances and
                                                ' their geocentric separation; it sets the off-axis
                                                ' gain used for interference.
                                                Dim topAngle = CommonRoutines.TopocentricAngle(dist1, dist2, geoAngle.Value)
                                                Dim FSL1 = CommonRoutines.FreeSpaceLoss(vFreq, dist1)
                                                Dim FSL2 = CommonRoutines.FreeSpaceLoss(vFreq, dist2)
                                                ' Nothing skips this station without a further
                                                ' message here; Retrieve_OffAxisGain raises its own
                                                ' errors.
                                                Dim OFFaxisGain = Retrieve_OffAxisGain(objGroupES, topAngle)
                                                If OFFaxisGain.HasValue Then
                                                    For Each vEmiss In vGroup.Emissions
                                                        If vEmiss.PSDoverBW.HasValue Then
                                                            For Each iEmiss In iGroup.Emissions
                                                                If iEmiss.PSDoverBW.HasValue Then
                                                                    ' The carrier's receive slot gets the station's
                                                                    ' maximum gain, while the interference gets the
                                                                    ' off-axis gain. RetrievePSD never returns Nothing
                                                                    ' here, because PSDoverBW was checked just above.
                                                                    Dim res As New Result(RetrievePSD(vEmiss).Value, RetrievePSD(iEmiss).Value, _
                                                                                          EIRP, objGroupES.Noise.Value, ESGainMax, _
                                                                                          FSL1, dist1, _
                                                                                          EIRP2, OFFaxisGain.Value, FSL2, _
                                                                                          dist2, topAngle, objGroupES.RefSitSE)
                                                                    Dim objOutput As New ResultDownlink(objGroupES, objGroupES.Location, vEmiss, iEmiss, assFreq, res, AssumptionUseCR355ROP, False)
                                                                    If IncludeDownlink OrElse IncludeDownlinkGrid Then
                                                                        ' Keyed by the victim assignment's frequency rather
                                                                        ' than the overlap's, the same key the grid
                                                                        ' reference lookup uses. A clone is stored, so the
                                                                        ' cached copy is independent of the result raised in
                                                                        ' the event.
                                                                        Data.lstResultDownlink.Add(vGroup.GroupID, iESct, Convert.ToSingle(assFreq.vFreq.Assigned(Frequency.enumType.MHz)), res.Clone)
                                                                    End If
                                                                    If IncludeAggregate Then
                                                                        ' Uses the same frequency key that
                                                                        ' PerformAggregateDown searches with, and keeps only
                                                                        ' the worst C/I per key across emission pairs and
                                                                        ' interferers.
                                                                        Data.lstResultStrapDownlink.Add(vGroup.GroupID, iESct, Convert.ToSingle(assFreq.vFreq.Assigned(Frequency.enumType.MHz)), objOutput.Clone)
                                                                    End If
                                                                    If IncludeDownlink Then
                                                                        OnPerformedCalculation_Downlink(New ResultEventArgs(objOutput, prov))
                                                                    End If
                                                                Else
                                                                    OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "No Interferer Emission PSD over Necessary Bandwidth found."))
                                                                    ' Stops the whole routine; results already raised
                                                                    ' for earlier stations stay raised.
                                                                    Return False
                                                                End If
                                                            Next
                                                        Else
                                                            OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "No Victim Emission PSD over Necessary Bandwidth found."))
                                                            Return False
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Else
                                            OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "No Victim Satellite Gain at test point location found."))
                                        End If
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth Station has no Noise temperature."))
                                    End If
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth Station has no maximum gain."))
                                End If
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth Station has no location defined for test point."))
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth station type not test point."))
                        End If
                    Next
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, "No interferer satellite gain value found."))
                    Return False
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No victim satellite gain value found."))
                Return False
            End If
        Else
            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent.Parent, "Unable to calculate geocentric anglular separation."))
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Scans the victim service-area grid for a downlink group pair. On the first call it raises a
    ''' result for every vertex and emission pair and records the worst vertex. Later calls for the
    ''' same first earth station and interfering beam compute only that vertex. Reference values are
    ''' interpolated from the stored test-point results, so PerformDownlink must have stored them
    ''' first.
    ''' </summary>
    Private Function PerformDownlinkGrid(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal assFreq As AssignmentOverlapData, ByVal prov As Space_Coordination_Provision, _
                         Optional ByVal geoAngle As Nullable(Of Single) = Nothing) As Boolean
        Dim vFreq As Single = CType(assFreq.overlap.Assigned(Frequency.enumType.MHz), Single) 'Frequency in MHz
        If Not geoAngle.HasValue Then
            geoAngle = vGroup.Parent.Parent.CalculateOrbitalSeparation(iGroup.Parent.Parent)
        End If
        If geoAngle.HasValue Then
            If vGroup.Parent.Gain.HasValue Then
                If iGroup.Parent.Gain.HasValue Then
                    'As grid is the same for all Earth stations, we only need the first entry in the list
                    'Noise is also the weakest point in CN so finding worst case interference with strongest response may not provide worst C/I
                    If vGroup.AssociatedEarthStations.Count > 0 Then
                        ' Only the first station's noise and antenna data are used; the grid
                        ' itself comes from the service area.
                        Dim objGroupES = vGroup.AssociatedEarthStations(0)
                        If objGroupES.CoAntenna IsNot Nothing AndAlso objGroupES.CoAntenna.GainMax.HasValue Then
                            Dim ESGainMax As Single = objGroupES.CoAntenna.GainMax.Value
                            If objGroupES.Noise.HasValue Then

                                ' Victim beam gains use the Wanted type and interfering beam gains
                                ' the Interferer type. Nothing means an error has already been
                                ' raised.
                                Dim objESGrid = Retrieve_ESGrid2(vGroup.Parent, vGroup, vGroup.Parent, True, iGroup.Parent, False)
                                If objESGrid Is Nothing Then Return False
                                'First loop finds the worst point, later runs only use the cached worst point
                                Dim tmpworstESlocation = Data.lstWorstESLocation.Find(objGroupES, iGroup.Parent)
                                ' Worst degradation found while scanning; tracked only when no
                                ' cached worst location exists.
                                Dim worstdegradation As Nullable(Of Double)
                                worstdegradation = Nothing
                                Dim worstESgainIndex As Nullable(Of Integer)
                                worstESgainIndex = Nothing
                                ' With a cached location, the loop body runs once at that index
                                ' and then exits.
                                For grdIndex As Integer = 0 To objESGrid.grid.Count - 1
                                    Dim objGridPoint As PointF
                                    Dim ESgain As Single
                                    Dim ESgain2 As Single

                                    If tmpworstESlocation Is Nothing Then
                                        objGridPoint = objESGrid.grid(grdIndex)
                                        ESgain = objESGrid.gain(grdIndex)
                                        ESgain2 = objESGrid.gain2(grdIndex)
                                    Else
                                        ' The cached index is applied to the grid retrieved above,
                                        ' whose point and gain lists are index-aligned.
                                        objGridPoint = objESGrid.grid(tmpworstESlocation.pointIndex.Value)
                                        ESgain = objESGrid.gain(tmpworstESlocation.pointIndex.Value)
                                        ESgain2 = objESGrid.gain2(tmpworstESlocation.pointIndex.Value)
                                    End If
                                    ' Same carrier and interference terms as in PerformDownlink,
                                    ' but with beam gains taken from the grid for this vertex.
                                    Dim EIRP As Single = vGroup.Parent.Gain.Value + ESgain
                                    Dim EIRP2 As Single = iGroup.Parent.Gain.Value + ESgain2
                                    Dim dist1 = CommonRoutines.DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, objGridPoint)
                                    Dim dist2 = CommonRoutines.DistanceEStoSat(iGroup.Parent.Parent.OrbitalPosition.Value, objGridPoint)
                                    Dim topAngle = CommonRoutines.TopocentricAngle(dist1, dist2, geoAngle.Value)
                                    Dim FSL1 = CommonRoutines.FreeSpaceLoss(vFreq, dist1)
                                    Dim FSL2 = CommonRoutines.FreeSpaceLoss(vFreq, dist2)
                                    Dim OFFaxisGain = Retrieve_OffAxisGain(objGroupES, topAngle)
                                    If OFFaxisGain.HasValue Then
                                        Dim OFFaxisGain2 = OFFaxisGain.Value
                                        For Each vEmiss In vGroup.Emissions
                                            If vEmiss.PSDoverBW.HasValue Then
                                                For Each iEmiss In iGroup.Emissions
                                                    If iEmiss.PSDoverBW.HasValue Then
                                                        Dim res As New Result(RetrievePSD(vEmiss).Value, RetrievePSD(iEmiss).Value, _
                                                                              EIRP, objGroupES.Noise.Value, ESGainMax, _
                                                                              FSL1, dist1, _
                                                                              EIRP2, OFFaxisGain2, FSL2, _
                                                                              dist2, topAngle, Nothing)
                                                        ' There is no station data at a grid vertex, so the
                                                        ' accepted C/I is replaced by a value interpolated
                                                        ' from the stored test-point results.
                                                        res.CIAccepted = Appendix30B_Annex4.CalculateRefSitSE_Grid(Data.lstResultDownlink, objGridPoint, vGroup, _
                                                                                                     Convert.ToSingle(assFreq.vFreq.Assigned(Frequency.enumType.MHz)), iGroup, _
                                                                                                     res, AssumptionUseCR355ROP)
                                                        Dim objOutput As New ResultDownlink(objGroupES, objGridPoint, vEmiss, iEmiss, assFreq, res, AssumptionUseCR355ROP, True)
                                                        ' The largest degradation wins, across vertices and
                                                        ' emission pairs; ties keep the earlier one.
                                                        If tmpworstESlocation Is Nothing AndAlso objOutput IsNot Nothing Then
                                                            Dim tmpdegredation = objOutput.Degradation
                                                            If tmpdegredation.HasValue Then
                                                                If Not worstdegradation.HasValue OrElse tmpdegredation.Value > worstdegradation.Value Then
                                                                    worstESgainIndex = grdIndex
                                                                    worstdegradation = tmpdegredation
                                                                End If
                                                            End If
                                                        End If
                                                        ' Raised regardless of IncludeDownlink. Grid results
                                                        ' are not added to the strapped lists, so they never
                                                        ' enter aggregates.
                                                        OnPerformedCalculation_Downlink(New ResultEventArgs(objOutput, prov))
                                                    Else
                                                        OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "No Interferer Emission PSD over Necessary Bandwidth found."))
                                                        ' Leaves only the interferer emission loop; the
                                                        ' victim emission loop and the vertex loop continue.
                                                        Exit For
                                                    End If
                                                Next
                                            Else
                                                OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "No Victim Emission PSD over Necessary Bandwidth found."))
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' In the cached case only the one vertex is needed.
                                    If tmpworstESlocation IsNot Nothing Then
                                        Exit For
                                    End If
                                Next
                                'If we have an existing one we don't bother
                                If tmpworstESlocation Is Nothing AndAlso worstESgainIndex.HasValue Then
                                    ' Stored once per station and interfering beam. If no result
                                    ' was computed, for example because the grid was empty,
                                    ' nothing is stored and the next call scans again.
                                    Data.lstWorstESLocation.Add(New DataCache.WorstESLocation(objGroupES, iGroup.Parent, worstESgainIndex))
                                End If
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth Station has no Noise temperature."))
                                Return False
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth Station has no maximum gain."))
                            Return False
                        End If
                    End If 'Any earth stations.
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, "No interferer satellite gain value found."))
                    Return False
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No victim satellite gain value found."))
                Return False
            End If
        Else
            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent.Parent, "Unable to calculate geocentric anglular separation."))
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Computes uplink C/I at the victim satellite. The wanted carrier comes from each victim test
    ''' point. The interference comes from each interfering test point whose antenna, aimed at its
    ''' own satellite, radiates toward the victim satellite at the topocentric angle. Every victim
    ''' station is paired with every interfering station and every emission pair. Group-level gaps
    ''' return False; per-station gaps raise an error and continue.
    ''' </summary>
    Private Function PerformUplink(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal assFreq As AssignmentOverlapData, ByVal prov As Space_Coordination_Provision, _
                                   Optional ByVal geoAngle As Nullable(Of Single) = Nothing) As Boolean
        Dim vFreq As Single = CType(assFreq.overlap.Assigned(Frequency.enumType.MHz), Single) 'Frequency in MHz
        If Not geoAngle.HasValue Then
            geoAngle = vGroup.Parent.Parent.CalculateOrbitalSeparation(iGroup.Parent.Parent)
        End If
        If geoAngle.HasValue Then
            If vGroup.Parent.Gain.HasValue Then
                ' Uplink noise comes from the victim group rather than the earth station, because
                ' the receiver here is the satellite.
                If vGroup.Noise.HasValue Then
                    For iESct = 1 To vGroup.AssociatedEarthStations.Count 'Loop through possible earth station locations in group
                        Dim objGroupES = vGroup.AssociatedEarthStations(iESct - 1)
                        If objGroupES.Type = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint Then
                            If objGroupES.Location.HasValue Then
                                If objGroupES.CoAntenna IsNot Nothing AndAlso objGroupES.CoAntenna.GainMax.HasValue Then
                                    Dim ESGainMax As Single = objGroupES.CoAntenna.GainMax.Value
                                    ' The victim beam's pattern gain toward the victim station,
                                    ' using the Wanted type.
                                    Dim objESvictimWanted = Retrieve_ESPoint(objGroupES, vGroup.Parent, typGain.Wanted)
                                    If objESvictimWanted IsNot Nothing AndAlso objESvictimWanted.gain.HasValue Then
                                        Dim EIRP As Single = vGroup.Parent.Gain.Value + objESvictimWanted.gain.Value
                                        Dim dist1 = CommonRoutines.DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, objGroupES.Location.Value)
                                        Dim FSL1 = CommonRoutines.FreeSpaceLoss(vFreq, dist1)
                                        For Each objGroupES2 In iGroup.AssociatedEarthStations 'Loop through possible interfering earth station locations in group
                                            If objGroupES2.Type = FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint Then
                                                If objGroupES2.Location.HasValue Then
                                                    If objGroupES2.CoAntenna IsNot Nothing AndAlso objGroupES2.CoAntenna.GainMax.HasValue Then
                                                        ' The victim beam's gain toward the interfering
                                                        ' station, using the gain type that ignores pointing
                                                        ' and rotational error.
                                                        Dim objESvictimInterferer2 = Retrieve_ESPoint(objGroupES2, vGroup.Parent, typGain.IgnorePointingAndRotationalError)
                                                        If objESvictimInterferer2 IsNot Nothing AndAlso objESvictimInterferer2.gain.HasValue Then
                                                            Dim EIRP2 As Single = vGroup.Parent.Gain.Value + objESvictimInterferer2.gain.Value
                                                            ' dist1b runs to the interferer's own satellite and
                                                            ' dist2 to the victim satellite; the angle between
                                                            ' them at the interfering station sets its off-axis
                                                            ' gain.
                                                            Dim dist1b = CommonRoutines.DistanceEStoSat(iGroup.Parent.Parent.OrbitalPosition.Value, objGroupES2.Location.Value)
                                                            Dim dist2 = CommonRoutines.DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, objGroupES2.Location.Value)
                                                            Dim topAngle = CommonRoutines.TopocentricAngle(dist1b, dist2, geoAngle.Value)
                                                            ' The interference path loss uses the distance from
                                                            ' the interfering station to the victim satellite.
                                                            Dim FSL2 = CommonRoutines.FreeSpaceLoss(vFreq, dist2)
                                                            Dim OFFaxisGain = Retrieve_OffAxisGain(objGroupES2, topAngle)
                                                            If OFFaxisGain.HasValue Then
                                                                For Each vEmiss In vGroup.Emissions
                                                                    If vEmiss.PSDoverBW.HasValue Then
                                                                        For Each iEmiss In iGroup.Emissions
                                                                            If iEmiss.PSDoverBW.HasValue Then
                                                                                Dim res As New Result(RetrievePSD(vEmiss).Value, RetrievePSD(iEmiss).Value, _
                                                                                      ESGainMax, CType(vGroup.Noise.Value, Single), _
                                                                                      EIRP, FSL1, dist1, _
                                                                                      OFFaxisGain.Value, EIRP2, FSL2, dist2, topAngle, objGroupES.RefSitSE)
                                                                                Dim objOutput As New ResultUplink(objGroupES, objGroupES.Location, vEmiss, objGroupES2, objGroupES2.Location, iEmiss, assFreq, res)

                                                                                If IncludeAggregate Then
                                                                                    ' Keyed by the victim assignment frequency and the
                                                                                    ' victim station's sequence number; the aggregate
                                                                                    ' routines look up with the same keys.
                                                                                    Data.lstResultStrapUplink.Add(vGroup.GroupID, iESct, Convert.ToSingle(assFreq.vFreq.Assigned(Frequency.enumType.MHz)), objOutput.Clone)
                                                                                End If
                                                                                If IncludeUplink Then
                                                                                    OnPerformedCalculation_Uplink(New ResultEventArgs(objOutput, prov))
                                                                                End If
                                                                            Else
                                                                                OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "No Interferer Emission PSD over Necessary Bandwidth found."))
                                                                                Return False
                                                                            End If
                                                                        Next
                                                                    Else
                                                                        OnErrorOccurred(New InterfaceDataEventArgs(vEmiss, "No Victim Emission PSD over Necessary Bandwidth found."))
                                                                        Return False
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    Else
                                                        OnErrorOccurred(New InterfaceDataEventArgs(objGroupES2, "Interferer Earth Station has no maximum gain."))
                                                    End If
                                                Else
                                                    OnErrorOccurred(New InterfaceDataEventArgs(objGroupES2, "Interferer Earth Station has no location defined for test point."))
                                                End If
                                            Else
                                                OnErrorOccurred(New InterfaceDataEventArgs(objGroupES2, "Interferer Earth station type not test point."))
                                            End If
                                        Next
                                    Else
                                        OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "No Victim Satellite Gain at test point location found."))
                                    End If
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth Station has no maximum gain."))
                                End If
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth Station has no location defined for test point."))
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(objGroupES, "Victim Earth station type not test point."))
                        End If
                    Next
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "Victim Group has no Noise temperature."))
                    Return False
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No victim satellite gain value found."))
                Return False
            End If
        Else
            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent.Parent, "Unable to calculate geocentric anglular separation."))
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds aggregate results for a downlink victim group. For each assignment and victim station
    ''' it takes the worst stored downlink result. For each plan strap linking this downlink to an
    ''' uplink group and frequency, it adds the worst stored uplink result for that strap. Without
    ''' straps it raises a downlink-only aggregate. It reads only the strapped lists, so Run's first
    ''' pass must have filled them.
    ''' </summary>
    Private Sub PerformAggregateDown(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, _
                                     Optional ByVal orbSep As Nullable(Of Single) = Nothing, _
                                     Optional ByVal overlap As Frequencies = Nothing, _
                         Optional ByVal lstFreq As List(Of AssignmentOverlapData) = Nothing)
        'Apparently we have no restrictions on bandwidth from a spectrum point of view, e.g. 14GHz-14.25GHz is allowed for aggregate although expectd would be 14.25GHz-15GHz for FSS (F)
        If Not orbSep.HasValue Then
            orbSep = vGroup.Parent.Parent.CalculateOrbitalSeparation(iGroup.Parent.Parent)
        End If
        If overlap Is Nothing Then
            overlap = vGroup.Freq.Intersect(iGroup.Freq)
        End If
        If lstFreq Is Nothing Then
            lstFreq = GenerateAssignmentOverlapList(vGroup, iGroup)
        End If
        If orbSep.HasValue AndAlso overlap IsNot Nothing AndAlso lstFreq.Count > 0 Then

            If overlap IsNot Nothing Then
                Dim CAT As Nullable(Of Single) = Nothing
                Dim CBand As Boolean = False
                If overlap.IsOverlap(AP30B_CBAND) Then
                    CAT = ORB_SEP_C : CBand = True
                ElseIf overlap.IsOverlap(AP30B_KUBAND) Then
                    CAT = ORB_SEP_Ku : CBand = False
                End If
                'Earlier only greater than ORB_SEP_C, which was wrong
                If CAT.HasValue AndAlso orbSep.Value <= CAT.Value Then

                    ' Condition 3 selects the aggregate provision code.
                    Dim Prov As New Space_Coordination_Provision(AP30B_Provision(vGroup.Parent.Parent, iGroup.Parent.Parent, CBand, 3))
                    For Each objOver In lstFreq
                        Dim vFreq As Single = CType(objOver.vFreq.Assigned(Frequency.enumType.MHz), Single) 'Frequency in MHz
                        ' Plan straps from the notice for this downlink group and frequency;
                        ' Nothing or an empty list means a downlink-only aggregate.
                        Dim tmpPlanStraps = vGroup.Parent.Parent.RetrievePlanStrapsFromDownlink(vGroup.GroupID, vFreq)
                        For iESct = 1 To vGroup.AssociatedEarthStations.Count 'Loop through possible earth station locations in group
                            Dim objGroupES = vGroup.AssociatedEarthStations(iESct - 1)
                            ' The worst downlink result for this station across all interferers
                            ' stored so far. With no result there is nothing to aggregate for the
                            ' station.
                            Dim objResDown = Data.lstResultStrapDownlink.Find(vGroup.GroupID, iESct, vFreq)
                            If objResDown IsNot Nothing Then
                                If tmpPlanStraps IsNot Nothing AndAlso tmpPlanStraps.Count > 0 Then
                                    For Each objPlanStraps In tmpPlanStraps
                                        ' This lookup ignores the sequence number and takes the
                                        ' lowest C/I among all uplink stations. FreqUp must have a
                                        ' value, and a strap with no stored uplink result is
                                        ' skipped.
                                        Dim objResUp = Data.lstResultStrapUplink.Find(objPlanStraps.GrpUp, objPlanStraps.FreqUp.Value)
                                        If objResUp IsNot Nothing Then
                                            ' Reference situation record from the notice; its
                                            ' RefSitAgg becomes the aggregate's accepted C/I.
                                            Dim tmpAGG = LookupAggregateReferenceSituation(vGroup.Parent.Parent, objResDown.data, iESct, objResUp.data, objResUp.seqNo, CBand)
                                            Dim tmpRefSitAgg As Nullable(Of Single)
                                            tmpRefSitAgg = Nothing
                                            If tmpAGG IsNot Nothing Then
                                                tmpRefSitAgg = tmpAGG.RefSitAgg
                                            End If
                                            ' Strapped pairs use 0.25 unless the strap carries its
                                            ' own tolerance; the plan-code branch also gives 0.25.
                                            Dim aggTolerance As Single = 0.25
                                            If objPlanStraps.AggTolerance.HasValue Then
                                                aggTolerance = objPlanStraps.AggTolerance.Value
                                            ElseIf vGroup.Parent.Parent.PlanCode = ZendaDor.FilingData.NoticeExtraData.typPlanCode.R13List OrElse vGroup.Parent.Parent.PlanCode = NoticeExtraData.typPlanCode.R2Mod Then
                                                aggTolerance = 0.25
                                            End If
                                            ' Example: an aggregated C/I of 20.80 against a
                                            ' reference of 21 is a degradation of 0.20, which
                                            ' passes 0.25 but would fail 0.05.
                                            Dim objOutput As New ResultAggregate(objResDown.data, objResUp.data, tmpRefSitAgg, aggTolerance)
                                            OnPerformedCalculation_Aggregate(New ResultEventArgs(objOutput, Prov))
                                        End If
                                    Next
                                Else
                                    Dim tmpAGG = LookupAggregateReferenceSituation(vGroup.Parent.Parent, objResDown.data, iESct, Nothing, 0, CBand)
                                    Dim tmpRefSitAgg As Nullable(Of Single)
                                    tmpRefSitAgg = Nothing
                                    If tmpAGG IsNot Nothing Then
                                        tmpRefSitAgg = tmpAGG.RefSitAgg
                                    End If
                                    ' No tolerance is given, so the constructor's default of 0.05
                                    ' applies.
                                    Dim objOutput As New ResultAggregate(objResDown.data, Nothing, tmpRefSitAgg)
                                    OnPerformedCalculation_Aggregate(New ResultEventArgs(objOutput, Prov))
                                End If
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                End If 'cat found i.e. band frequency in cband Or Ku
            Else
                OnWarningOccurred(New InterfaceDataEventArgs(vGroup, "No frequency overlap between groups."))
            End If
        Else
            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent.Parent, "Unable to calculate geocentric angular separation."))
        End If
    End Sub
    ''' <summary>
    ''' Builds uplink-only aggregates for uplink victim groups whose assignment has no plan straps;
    ''' strapped uplinks are already paired in PerformAggregateDown.
    ''' </summary>
    Private Sub PerformAggregateUplink(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, _
                                       Optional ByVal orbSep As Nullable(Of Single) = Nothing, _
                                       Optional ByVal overlap As Frequencies = Nothing, _
                         Optional ByVal lstFreq As List(Of AssignmentOverlapData) = Nothing)
        'Apparently we have no restrictions on bandwidth from a spectrum point of view, e.g. 14GHz-14.25GHz is allowed for aggregate although expectd would be 14.25GHz-15GHz for FSS (F)
        If Not orbSep.HasValue Then
            orbSep = vGroup.Parent.Parent.CalculateOrbitalSeparation(iGroup.Parent.Parent)
        End If
        If overlap Is Nothing Then
            overlap = vGroup.Freq.Intersect(iGroup.Freq)
        End If
        If lstFreq Is Nothing Then
            lstFreq = GenerateAssignmentOverlapList(vGroup, iGroup)
        End If
        If orbSep.HasValue AndAlso overlap IsNot Nothing AndAlso lstFreq.Count > 0 Then
            If overlap IsNot Nothing Then
                Dim CAT As Nullable(Of Single) = Nothing
                Dim CBand As Boolean = False
                If overlap.IsOverlap(AP30B_CBAND) Then
                    CAT = ORB_SEP_C : CBand = True
                ElseIf overlap.IsOverlap(AP30B_KUBAND) Then
                    CAT = ORB_SEP_Ku : CBand = False
                End If
                'Earlier only greater than ORB_SEP_C, which was wrong
                If CAT.HasValue AndAlso orbSep.Value <= CAT.Value Then

                    Dim Prov As New Space_Coordination_Provision(AP30B_Provision(vGroup.Parent.Parent, iGroup.Parent.Parent, CBand, 3))
                    For Each objOver In lstFreq
                        Dim vFreq As Single = CType(objOver.vFreq.Assigned(Frequency.enumType.MHz), Single) 'Frequency in MHz
                        ' Straps for this uplink group and frequency; any strap present suppresses
                        ' output here.
                        Dim tmpPlanStraps = vGroup.Parent.Parent.RetrievePlanStrapsFromUplink(vGroup.GroupID, vFreq)
                        For iESct = 1 To vGroup.AssociatedEarthStations.Count 'Loop through possible earth station locations in group
                            Dim objGroupES = vGroup.AssociatedEarthStations(iESct - 1)
                            Dim objResUp = Data.lstResultStrapUplink.Find(vGroup.GroupID, iESct, vFreq)
                            If objResUp IsNot Nothing Then
                                ' With no downlink result, LookupAggregateReferenceSituation takes
                                ' the station number from the uplink side, so the zero passed for
                                ' the downlink number is not used.
                                If tmpPlanStraps Is Nothing OrElse tmpPlanStraps.Count <= 0 Then
                                    Dim tmpAGG = LookupAggregateReferenceSituation(vGroup.Parent.Parent, Nothing, 0, objResUp.data, iESct, CBand)
                                    Dim tmpRefSitAgg As Nullable(Of Single)
                                    tmpRefSitAgg = Nothing
                                    If tmpAGG IsNot Nothing Then
                                        tmpRefSitAgg = tmpAGG.RefSitAgg
                                    End If
                                    Dim objOutput As New ResultAggregate(Nothing, objResUp.data, tmpRefSitAgg)
                                    OnPerformedCalculation_Aggregate(New ResultEventArgs(objOutput, Prov))
                                End If
                            End If
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                End If 'cat found i.e. band frequency in cband Or Ku
            Else
                OnWarningOccurred(New InterfaceDataEventArgs(vGroup, "No frequency overlap between groups."))
            End If
        Else
            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent.Parent, "Unable to calculate geocentric angular separation."))
        End If
    End Sub
    ''' <summary>
    ''' Maps the interferer's provision code, the victim's plan status, the band and the calculation
    ''' condition to a provision enum. Callers use condition 1 for uplink, 2 for downlink and 3 for
    ''' aggregate. Any combination without a case returns None.
    ''' </summary>
    Private Function AP30B_Provision(ByVal vNotice As cNoticeData, ByVal iNotice As cNoticeData, ByVal blnCBand As Boolean, ByVal Condition As Integer) As Space_Coordination_Provision.enumSpace_Coordination_Provision
        '  1   Case of receiving/transmitting the same receiving space station (see § 4): Type 1   Not in master
        '  2   Case of the common maximum error of receiving/transmitting satellites (see Appendix 8): Type 2   Not in master
        '  3   Reference situation for aggregate analysis (see Annex 5): Type 3   Not in master (another aggregate)
        Dim blnTrue = True
        ' The outer match is on the interferer's provision string.
        Select Case iNotice.Provision 'Use interferer or worst case scenario
            'As specific provision is missing for either uplink or downlink we are testing for all possibilities
            Case "A30B#6.1A", "A30B#6.1C", "A30B#6.1M", "A30B#6.1T"
                ' A victim in the plan takes the A variant regardless of its own provision string.
                If vNotice.IsFSSPlan Then
                    Select Case blnCBand
                        ' blnTrue holds True, so this acts as Case True.
                        Case blnTrue
                            Select Case Condition
                                Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_1
                                Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_1
                                Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_1
                            End Select
                        Case False
                            Select Case Condition
                                Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A1_2
                                Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A2_2
                                Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5A3_2
                            End Select
                    End Select
                Else
                    ' For a victim outside the plan, its own provision string picks the C or B
                    ' variant, and any other string falls through to None.
                    Select Case vNotice.Provision
                        Case "A30B#6.1A", "A30B#6.1C", "A30B#6.1M", "A30B#6.1T"
                            Select Case blnCBand
                                Case blnTrue
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_1
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_1
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_1
                                    End Select
                                Case False
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C1_2
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C2_2
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5C3_2
                                    End Select
                            End Select
                        Case "A30B#6.17", "A30B#6.25"
                            Select Case blnCBand
                                Case blnTrue
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_1
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_1
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_1
                                    End Select
                                Case False
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B1_2
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B2_2
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_5B3_2
                                    End Select
                            End Select
                    End Select
                End If
            ' The second outer case also accepts the "AP30B#6.25" spelling for the interferer; the
            ' inner victim match lists only the A30B spellings.
            Case "A30B#6.17", "A30B#6.25", "AP30B#6.25"
                If vNotice.IsFSSPlan Then
                    Select Case blnCBand
                        Case blnTrue
                            Select Case Condition
                                Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21A1_1
                                Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21A2_1
                                Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21A3_1
                            End Select
                        Case False
                            Select Case Condition
                                Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21A1_2
                                Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21A2_2
                                Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21A3_2
                            End Select
                    End Select
                Else
                    Select Case vNotice.Provision
                        Case "A30B#6.1A", "A30B#6.1C", "A30B#6.1M", "A30B#6.1T"
                            Select Case blnCBand
                                Case blnTrue
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21C1_1
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21C2_1
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21C3_1
                                    End Select
                                Case False
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21C1_2
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21C2_2
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21C3_2
                                    End Select
                            End Select
                        Case "A30B#6.17", "A30B#6.25"
                            Select Case blnCBand
                                Case blnTrue
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21B1_1
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21B2_1
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21B3_1
                                    End Select
                                Case False
                                    Select Case Condition
                                        Case 1 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21B1_2
                                        Case 2 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21B2_2
                                        Case 3 : Return Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_21B3_2
                                    End Select
                            End Select
                    End Select
                End If
        End Select
        ' Also reached when Condition is not 1, 2 or 3.
        Return Space_Coordination_Provision.enumSpace_Coordination_Provision.None
    End Function
    ''' <summary>
    ''' Cross product of victim and interferer assignments, keeping only overlapping pairs. Example:
    ''' two victim and three interferer assignments give up to six entries, in
    ''' victim-then-interferer order.
    ''' </summary>
    Private Function GenerateAssignmentOverlapList(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData) As List(Of AssignmentOverlapData)
        Dim lstOverlap As New List(Of AssignmentOverlapData)
        For Each vFreq In vGroup.Freq.Data
            For Each iFreq In iGroup.Freq.Data
                If vFreq.IsOverlap(iFreq) Then
                    Dim objOverlap = vFreq.Intersect(iFreq)
                    lstOverlap.Add(New AssignmentOverlapData(vFreq, iFreq, objOverlap))
                End If
            Next
        Next
        Return lstOverlap
    End Function
    ''' <summary>
    ''' Returns the earth station's off-axis gain at the given angle, from a cached per-station gain
    ''' object. If that object throws an APL or earth station antenna exception, it warns and marks
    ''' the object to use the default pattern from then on. It then falls through to a built-in
    ''' pattern scaled by the station's maximum gain. A CoordinationException, or a failure of the
    ''' default pattern, returns Nothing after raising an error.
    ''' </summary>
    Private Function Retrieve_OffAxisGain(ByVal es As cAssociatedEarthStationData, ByVal offaxisAngle As Single) As Nullable(Of Single)
        If es.CoAntenna IsNot Nothing Then
            ' Chooses which of two cached gain implementations serves this station; each keeps its
            ' own useDefaultPattern flag.
            If AssumptionUseESInterpolation Then
                Dim objESGain = Data.lstESInterpolate.Find(es)
                If objESGain Is Nothing Then
                    objESGain = New CommonDataCache.ESInterpolateGain(es)
                    Data.lstESInterpolate.Add(objESGain)
                End If
                ' After one failure, the cached flag sends every later call for this station
                ' straight to the default pattern.
                If Not objESGain.useDefaultPattern Then
                    Try
                        Return objESGain.Gain(offaxisAngle)
                    Catch ex As CoordinationException
                        OnErrorOccurred(New InterfaceDataEventArgs(es, ex.Message))
                        Return Nothing
                    Catch apl As ITUAPI.APL.APLException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error: " & apl.Message & ", so default pattern used (see Appendix 8)."))
                        ' There is no return here, so control drops out of the If into the
                        ' default-pattern block below.
                        objESGain.useDefaultPattern = True
                    Catch apl As ZendaDor.Antenna_EarthStation.Antenna_EarthStationException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error: " & apl.Message & ", so default pattern used (see Appendix 8)."))
                        objESGain.useDefaultPattern = True
                    End Try
                End If
            Else
                Dim objESGain = Data.lstESLookup.Find(es)
                If objESGain Is Nothing Then
                    objESGain = New CommonDataCache.ESLookupGain(es)
                    Data.lstESLookup.Add(objESGain)
                End If
                If Not objESGain.useDefaultPattern Then
                    Try
                        Return objESGain.Gain(offaxisAngle)
                    Catch ex As CoordinationException
                        OnErrorOccurred(New InterfaceDataEventArgs(es, ex.Message))
                        Return Nothing
                    Catch apl As ITUAPI.APL.APLException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error code: " & apl.Message & ", so default pattern used (See Appendix 8)."))
                        objESGain.useDefaultPattern = True
                    Catch apl As ZendaDor.Antenna_EarthStation.Antenna_EarthStationException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error code: " & apl.Message & ", so default pattern used (See Appendix 8)."))
                        objESGain.useDefaultPattern = True
                    End Try
                End If
            End If
            'Only reached when the default pattern is to be used
            Try
                'recommend table for C/Ku 0, 2.5, 1.5 + off axis
                'And they also mention possibility of a very specific gain pattern already sutplied in the AP5  BR Data publication
                'replacing of the following rec 0 2.5 1.5+off axis 
                Dim tmp As New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.AP8_DEFAULT, es.CoAntenna.GainMax)
                'Assuming CoAntenna is set as G0 is not defined but we need to check
                Return tmp.Gain(offaxisAngle)
            Catch apl As ZendaDor.Antenna_EarthStation.Antenna_EarthStationException
                ' Callers take this Nothing as a signal to skip the station or vertex.
                OnErrorOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain through the default pattern, error code: " & apl.Message & ", so this case has been ignored."))
                Return Nothing
            End Try
        Else
            OnErrorOccurred(New InterfaceDataEventArgs(es, "No earth station data found, so this case has been ignored."))
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Returns the cached satellite gain toward a station for the given beam and gain type,
    ''' creating it on first request.
    ''' </summary>
    Private Function Retrieve_ESPoint(ByVal es As cAssociatedEarthStationData, _
                                      ByVal Beam As cBeamData, _
                                      ByVal typGain As Antenna_SpaceStation.typGain) As Appendix30B_Annex4.DataCache.ESPoint
        ' Data is NonSerialized, so after deserialisation it starts as Nothing and is recreated
        ' here.
        If Data Is Nothing Then Data = New Appendix30B_Annex4.DataCache
        Dim objESPoint = Data.lstESPoint.Find(es, Beam, typGain)
        If objESPoint Is Nothing Then
            objESPoint = New DataCache.ESPoint(es, Beam, typGain)
            Data.lstESPoint.Add(objESPoint)
        End If
        Return objESPoint
    End Function
    ''' <summary>
    ''' Validates the service area of saGroup within saBeam, then returns the cached grid for that
    ''' area and the two beams. A missing grid is built on first request, once both beams' diagrams
    ''' pass CommonRoutines.Diagrams_SpaceStation_TestAntennaCO. Every failure raises an error or
    ''' warning and returns Nothing. An Antenna_SpaceStationException thrown while building is
    ''' reported against the second beam.
    ''' </summary>
    Private Function Retrieve_ESGrid2(ByVal saBeam As cBeamData, _
                                     ByVal saGroup As cGroupData, _
                                     ByVal cBeam As cBeamData, _
                                     ByVal blnWanted As Boolean, _
                                     ByVal cBeam2 As cBeamData, _
                                     ByVal blnWanted2 As Boolean) As Appendix30B_Annex4.DataCache.ESGrid2
        If Data Is Nothing Then Data = New Appendix30B_Annex4.DataCache
        Dim objSA As interfaceSpaceStationSA = Nothing
        If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
            OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
            Return Nothing
        Else
            ' A group without a service area number gets only a warning, but still no grid.
            If saGroup.SANumber.HasValue Then
                objSA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
                If objSA Is Nothing Then
                    OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & saGroup.SANumber.Value & "."))
                    Return Nothing
                Else
                    Dim errmsg As String = objSA.Test
                    If errmsg <> "" Then
                        OnErrorOccurred(New InterfaceDataEventArgs(saBeam, errmsg))
                        Return Nothing
                    End If
                End If
            Else
                OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
                Return Nothing
            End If
        End If

        ' The cache key is the service area and both beams, by identity; the wanted flags are not
        ' part of it.
        Dim objGrid = Data.lstESGrid2.Find(objSA, cBeam, cBeam2)
        If objGrid Is Nothing Then
            If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No beam diagrams found."))
                Return Nothing
            End If
            If cBeam2.Diagrams Is Nothing OrElse cBeam2.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam2, "No beam diagrams found."))
                Return Nothing
            End If
            Dim errmsg As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
            If errmsg = "" Then
                Dim errmsg2 As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(cBeam2.Diagrams)
                If errmsg2 = "" Then
                    Try
                        ' Built and cached only after both diagram tests return an empty string.
                        objGrid = New DataCache.ESGrid2(objSA, cBeam, blnWanted, cBeam2, blnWanted2, ct)
                        Data.lstESGrid2.Add(objGrid)
                    Catch spaceExc As Antenna_SpaceStation.Antenna_SpaceStationException
                        OnErrorOccurred(New InterfaceDataEventArgs(cBeam2, spaceExc.Message))
                        Return Nothing
                    End Try
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam2, errmsg2))
                    Return Nothing
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, errmsg))
                Return Nothing
            End If
        End If
        Return objGrid
    End Function
    ''' <summary>
    ''' Finds the notice's aggregate reference situation record that matches the victim groups of
    ''' the given results, the station number and a band label. A null result leaves its group as
    ''' Nothing, while a result whose group has no id counts as group 0.
    ''' </summary>
    Private Function LookupAggregateReferenceSituation(ByVal objNotice As cNoticeData, _
                                                       ByVal objResultDown As ResultDownlink, ByVal vESDownNumber As Integer, _
                                                       ByVal objResultUp As ResultUplink, ByVal vESUpNumber As Integer, _
                                                       ByVal blnCBand As Boolean) As cAP30BRefSitAggData
        Dim vGrpDown As Nullable(Of Integer) = Nothing
        If objResultDown IsNot Nothing Then
            vGrpDown = objResultDown.vEmiss.Parent.GroupID
            If Not vGrpDown.HasValue Then vGrpDown = 0
        End If
        Dim vgrpUp As Nullable(Of Integer) = Nothing
        If objResultUp IsNot Nothing Then
            vgrpUp = objResultUp.vEmiss.Parent.GroupID
            If Not vgrpUp.HasValue Then vgrpUp = 0
        End If
        ' The station number comes from the downlink side when it is present, otherwise from the
        ' uplink side.
        Dim vESNumber As Nullable(Of Integer) = Nothing
        If objResultDown IsNot Nothing Then
            vESNumber = vESDownNumber
        ElseIf objResultUp IsNot Nothing Then
            vESNumber = vESUpNumber
        End If
        ' C-band gives "6/4". Otherwise an uplink-only case gives "13/10", a downlink overlap
        ' below 11000 MHz gives "13/10", and one from 11000 MHz up gives "13/11". Example: 10950
        ' MHz gives "13/10" and 11200 MHz gives "13/11".
        Dim FreqBand As String = ""
        If blnCBand Then
            FreqBand = "6/4"
        ElseIf objResultDown Is Nothing Then
            FreqBand = "13/10"
        Else
            If objResultDown.freq.overlap.Assigned(Frequency.enumType.MHz) < 11000 Then
                FreqBand = "13/10"
            Else
                FreqBand = "13/11"
            End If
        End If
        For Each objAG In objNotice.AP30BRefSitAggs
            ' Comparisons on Nullable values are lifted: a Nothing on either side gives Nothing,
            ' and AndAlso short-circuits only on False. Example: if GrpDn matches but GrpUp is
            ' compared with Nothing, blnGroupU is Nothing.
            Dim blnGroupD As Nullable(Of Boolean) = objAG.GrpDn = vGrpDown
            Dim blnGroupU As Nullable(Of Boolean) = blnGroupD AndAlso objAG.GrpUp = vgrpUp
            Dim blnESint As Nullable(Of Boolean) = blnGroupU AndAlso objAG.SeqPt = vESNumber
            ' A Nothing comparison passes this test but fails HasValue below. A record is
            ' therefore returned only when every comparison is True and FreqBand matches.
            If blnESint Is Nothing OrElse blnESint Then
                If objAG.FreqBand = FreqBand AndAlso blnESint.HasValue Then
                    Return objAG
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Uses the lower of the two PSD figures when both exist, and Nothing when the PSD over
    ''' bandwidth is missing, even if the other is present. Example: -45 and -48 give -48.
    ''' </summary>
    Public Shared Function RetrievePSD(ByVal emiss As cEmissionData) As Nullable(Of Single)
        If emiss.PSDoverBW.HasValue Then
            If emiss.PSDoverNBW.HasValue Then
                Return Math.Min(emiss.PSDoverNBW.Value, emiss.PSDoverBW.Value)
            Else
                Return emiss.PSDoverBW.Value
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Interpolates an accepted C/I for a grid vertex from the victim group's stored test-point
    ''' downlink results at vFreq. The flag picks the variant that also adjusts for C/N differences.
    ''' Returns Nothing when no test point has a stored result.
    ''' </summary>
    Public Shared Function CalculateRefSitSE_Grid(ByVal objResults As DataCache.ResultDownlinkList, ByVal pt As PointF, ByVal vGroup As cGroupData, _
                                        ByVal vFreq As Single, ByVal iGroup As cGroupData, ByVal res As Result, ByVal AssumptionUseWRC2014Annex4ROP As Boolean) As Nullable(Of Single)
        If AssumptionUseWRC2014Annex4ROP Then
            Return CalculateRefSitSE_Grid2(objResults, pt, vGroup, vFreq, res)
        Else
            Return CalculateRefSitSE_Grid1(objResults, pt, vGroup, vFreq)
        End If
    End Function
    ''' <summary>
    ''' Inverse-square distance-weighted mean of each test point's reference value, each first
    ''' capped by the station's RefSitSE. Example: 20 at distance 100 and 24 at distance 200 get
    ''' weights 1e-4 and 2.5e-5, giving (0.002 + 0.0006) / 0.000125 = 20.8.
    ''' </summary>
    Private Shared Function CalculateRefSitSE_Grid1(ByVal objResults As DataCache.ResultDownlinkList, ByVal pt As PointF, ByVal group As cGroupData, _
                                        ByVal vFreq As Single) As Nullable(Of Single)

        Try
            ' The lock is released in the Finally block, so an exception inside the loop still
            ' unlocks.
            ITU_IDWM.Lock() '1 Thread by Instance ID
            Dim ptTorad = ZendaDor.Antenna.GlobalRoutines.PtDegToRad(pt)
            Dim UpperPart As Double = 0.0
            Dim LowerPart As Double = 0.0
            Dim AnyES As Boolean = False
            'Note that it appears that Grid is only for Wanted
            For iESct = 1 To group.AssociatedEarthStations.Count 'Loop through possible earth station locations in group
                Dim objGroupES = group.AssociatedEarthStations(iESct - 1)
                If objGroupES.Location.HasValue Then
                    Dim objResDown = objResults.Find(group.GroupID, iESct, vFreq)
                    If objResDown IsNot Nothing Then
                        ' Test-point reference from the stored worst Result, using the downlink
                        ' rule min(26.65, accepted C/I, C/N + 11.65).
                        Dim tmpSEREF_i As Single = Appendix30B_Annex4.ResultDownlink.ReferenceValueLookup(objResDown.data)
                        If objGroupES.RefSitSE.HasValue AndAlso objGroupES.RefSitSE.Value < tmpSEREF_i Then
                            tmpSEREF_i = objGroupES.RefSitSE.Value
                        End If
                        Dim ptiToRad = ZendaDor.Antenna.GlobalRoutines.PtDegToRad(objGroupES.Location.Value)
                        ' Distance from ITU_IDWM between the test point and the grid vertex, both
                        ' passed through PtDegToRad first.
                        Dim R As Single = ITU_IDWM.CalculateDistanceBetweenPoints(ptiToRad, ptTorad)
                        Dim geo As New Geometry
                        Dim Ri = geo.DistanceBetweenPointsOnEarth(ptiToRad, ptTorad)
                        ' The weight is the distance to the power -2, so nearer test points
                        ' dominate.
                        Dim Power2 As Double = Math.Pow(CType(R, Double), -2)
                        UpperPart += tmpSEREF_i * Power2
                        LowerPart += Power2
                        AnyES = True
                    End If 'Check interferer group is same as in earth station data structure
                End If 'Check location found
            Next 'Go through all earth stations in group one attribute for all points in grid
            If AnyES Then
                ' Weighted sum divided by total weight; with a single test point the result is
                ' just its reference value.
                Return CType(UpperPart / LowerPart, Single)
            End If
            Return Nothing
        Finally
            ITU_IDWM.UnLock()
        End Try

    End Function
    ''' <summary>
    ''' Same inverse-square interpolation as CalculateRefSitSE_Grid1, but each test point's
    ''' reference is first lowered by however much its C/N exceeds the grid vertex's C/N in res.
    ''' </summary>
    Private Shared Function CalculateRefSitSE_Grid2(ByVal objResults As DataCache.ResultDownlinkList, ByVal pt As PointF, ByVal group As cGroupData, _
                                        ByVal vFreq As Single, ByVal res As Result) As Nullable(Of Single)

        Try
            ITU_IDWM.Lock() '1 Thread by Instance ID
            Dim ptTorad = ZendaDor.Antenna.GlobalRoutines.PtDegToRad(pt)
            Dim UpperPart As Double = 0.0
            Dim LowerPart As Double = 0.0
            Dim AnyES As Boolean = False
            For iESct = 1 To group.AssociatedEarthStations.Count 'Loop through possible earth station locations in group
                Dim objGroupES = group.AssociatedEarthStations(iESct - 1)
                If objGroupES.Location.HasValue Then
                    Dim objResDown = objResults.Find(group.GroupID, iESct, vFreq)
                    If objResDown IsNot Nothing Then
                        Dim tmpResult = objResDown.data
                        Dim tmpSEREF_i As Single = Appendix30B_Annex4.ResultDownlink.ReferenceValueLookup(tmpResult)
                        If objGroupES.RefSitSE.HasValue AndAlso objGroupES.RefSitSE.Value < tmpSEREF_i Then
                            tmpSEREF_i = objGroupES.RefSitSE.Value
                        End If
                        Dim ptiToRad = ZendaDor.Antenna.GlobalRoutines.PtDegToRad(objGroupES.Location.Value)
                        Dim R As Single = ITU_IDWM.CalculateDistanceBetweenPoints(ptiToRad, ptTorad)
                        'This is new REC000 - 1713 but it is not implemented in reference spreadsheets 
                        'R2-REC-G-0100 PDFD slide 14 (2020.10)
                        Dim userCoverN = res.CoverN
                        Dim candidateCoverN = tmpResult.CoverN
                        ' Example: a test point with C/N 20 and a grid vertex with C/N 17 give a
                        ' delta of 3, so a reference of 23 becomes 20. A grid vertex with higher
                        ' C/N leaves the reference unchanged.
                        Dim delta = candidateCoverN - userCoverN
                        If delta > 0 Then
                            tmpSEREF_i = tmpSEREF_i - delta
                        End If
                        Dim Power2 As Double = Math.Pow(CType(R, Double), -2)
                        UpperPart += tmpSEREF_i * Power2
                        LowerPart += Power2
                        AnyES = True
                    End If 'Check interferer group is same as in earth station data structure
                End If 'Check location found
            Next 'Go through all earth stations in group one attribute for all points in grid
            If AnyES Then
                ' Nothing is returned when no test point contributed, which leaves the grid result
                ' with no accepted C/I.
                Return CType(UpperPart / LowerPart, Single)
            End If
            Return Nothing
        Finally
            ITU_IDWM.UnLock()
        End Try

    End Function
End Class
End Namespace
