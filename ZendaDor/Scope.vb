Imports System.ComponentModel

''' <summary>
''' Holder for the scope criteria, their list, the level interfaces and the exception. Scope itself
''' only carries the two separators.
''' </summary>
Public Class Scope
    ''' <summary>
    ''' Splits a minimum from a maximum in range text. "10.5..12" gives 10.5 and 12. Text with two
    ''' ".." gives three parts and is rejected as an invalid range.
    ''' </summary>
    Public Const TextSeparator As String = ".."
    'separator used between items in the string representation of a lists
    Public Shared ItemSeparator As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator

    ''' <summary>
    ''' Ordered list of criteria that must all hold. Being Serializable, it can only be serialized
    ''' when every item type stored in it is serializable too, which is why each scope class carries
    ''' the attribute.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeList
        Inherits List(Of Scope.iScope)

        ''' <summary>
        ''' Empty list. Applies on it returns Yes and ToString gives "(all)".
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copy constructor. Each item is copied through its own Clone, so changes to items of the
        ''' copy do not reach the source list. lst must not be Nothing.
        ''' </summary>
        Public Sub New(ByVal lst As List(Of iScope)) 'will make a deep copy

            ' Walks the source in its own order, so the copy keeps the item order, and that order
            ' is the order in which ScopeList.Applies later tests the items. The source must not
            ' be changed while this loop runs, because a List enumerator throws when its list is
            ' modified during enumeration.
            For Each s As iScope In lst
                ' Every criterion class in this file builds its clone through its own constructor
                ' from its fields. The new list therefore holds new criterion objects, and setting
                ' Value or typOperator on one of them leaves the source item as it was. A Nothing
                ' entry in lst throws here.
                Add(s.Clone)
            Next
        End Sub


        ''' <returns>
        ''' enumScopeApplies.Unknown - when for some scope properties we do not have any info (typically we check a filing scope against an object at a level higher than the corresponding data group.
        ''' </returns>
        Public Function Applies(ByVal objData As Object) As enumScopeApplies
            ' Set when some item cannot be decided. It only affects the result when no item
            ' answers No, since a No ends the loop at once.
            Dim bUnknown As Boolean = False
            ' The five references form the path from the tested object up to its notice. Only the
            ' level passed in and the levels above it are filled below. Each item then reads the
            ' reference for its own level, and a Nothing there is what makes it answer Unknown.
            Dim notice As Coordination.Data.cNoticeData = Nothing
            Dim beam As Coordination.Data.cBeamData = Nothing
            Dim grp As Coordination.Data.cGroupData = Nothing
            Dim em As Coordination.Data.cEmissionData = Nothing
            Dim aes As Coordination.Data.cAssociatedEarthStationData = Nothing
            ' Dispatch is on the exact runtime type. A subclass of one of these data types matches
            ' no Case and leaves every reference Nothing, so each item then answers Unknown.
            ' objData must not be Nothing, since GetType is called on it.
            Select Case objData.GetType
                ' A notice is the top of the chain, so only notice is set. Every beam, group,
                ' frequency, emission and earth station item answers Unknown against a notice.
                Case GetType(Coordination.Data.cNoticeData)
                    ' Assigning an Object to a typed variable compiles only with Option Strict
                    ' off. The matching Case guarantees that the runtime conversion succeeds.
                    notice = objData
                Case GetType(Coordination.Data.cBeamData)
                    beam = objData
                    ' If the beam's Parent is Nothing, notice stays Nothing, and notice items then
                    ' answer Unknown for this beam instead of failing.
                    notice = beam.Parent
                ' Each level fills its own reference and walks Parent upward. Levels below the
                ' passed object stay Nothing, which is what turns lower-level items into Unknown.
                Case GetType(Coordination.Data.cGroupData)
                    grp = objData
                    ' The group must have a parent beam, because beam.Parent is read straight
                    ' after. A group whose Parent is Nothing raises a NullReferenceException
                    ' there, not an Unknown.
                    beam = grp.Parent
                    notice = beam.Parent
                ' An emission and an associated earth station both hang under a group, so either
                ' one yields the group, beam and notice. em and aes are never both set.
                Case GetType(Coordination.Data.cEmissionData)
                    em = objData
                    ' An emission needs a group, and that group needs a beam, since both Parents
                    ' are read in turn. Only the notice at the top of the chain may come back as
                    ' Nothing.
                    grp = em.Parent
                    beam = grp.Parent
                    notice = beam.Parent
                Case GetType(Coordination.Data.cAssociatedEarthStationData)
                    aes = objData
                    ' Same upward chain as for an emission, starting from the station's Parent
                    ' group, so the same preconditions hold.
                    grp = aes.Parent
                    beam = grp.Parent
                    notice = beam.Parent
            End Select
            ' The items are ANDed over three values. Any No returns No at once; otherwise any
            ' Unknown gives Unknown; otherwise Yes. An empty list therefore returns Yes. Example:
            ' [Orbital Position equals 19.2, Polarisation equals X] tested against a beam gives
            ' Unknown when the position matches, because the beam has no group for the
            ' polarisation test. It gives No when the position differs.
            For Each itm As Scope.iScope In Me
                ' Starts as Unknown, so an item implementing none of the level interfaces below
                ' counts as undecided, not as a match.
                Dim eApplies As enumScopeApplies = enumScopeApplies.Unknown
                ' Each item is judged at one level only, tested in the order notice, beam, group,
                ' frequency, emission, associated earth station. An item implementing more than
                ' one of these interfaces is judged by the first match. An item implementing none
                ' keeps Unknown.
                If TypeOf itm Is iScopeNotice Then
                    ' iScope itself declares no Applies, so the item is cast to its level
                    ' interface. The With block makes .Applies bind to the notice overload.
                    With CType(itm, iScopeNotice)
                        ' notice is Nothing when objData matched no Case, or when a beam's Parent
                        ' was Nothing.
                        If notice Is Nothing Then
                            eApplies = enumScopeApplies.Unknown
                        Else
                            ' The notice classes in this file return only Yes or No. An Unknown
                            ' from a notice item therefore comes only from the Nothing branch
                            ' above.
                            eApplies = .Applies(notice)
                        End If
                    End With
                ElseIf TypeOf itm Is iScopeBeam Then
                    With CType(itm, iScopeBeam)
                        ' beam is Nothing when a notice, or an object of an unlisted type, was
                        ' passed.
                        If beam Is Nothing Then
                            eApplies = enumScopeApplies.Unknown
                        Else
                            ' Beam classes here also return only Yes or No. For example, a beam
                            ' without a gain gives No from ScopeBeamGainRange, not Unknown.
                            eApplies = .Applies(beam)
                        End If
                    End With
                ElseIf TypeOf itm Is iScopeGroup Then
                    With CType(itm, iScopeGroup)
                        ' grp is set only for a group, an emission or an associated earth station,
                        ' so group items answer Unknown against a notice or a beam.
                        If grp Is Nothing Then
                            eApplies = enumScopeApplies.Unknown
                        Else
                            ' Against an emission or an earth station, a group item such as
                            ' ScopePolarisation is judged on the parent group, which was reached
                            ' through Parent above.
                            eApplies = .Applies(grp)
                        End If
                    End With
                ElseIf TypeOf itm Is iScopeFrequency Then
                    With CType(itm, iScopeFrequency)
                        ' Frequency items are judged on the group's Freq, so they need a group
                        ' even though they are not group-level items. Against a notice or a beam
                        ' they answer Unknown.
                        If grp Is Nothing Then
                            eApplies = enumScopeApplies.Unknown
                        Else
                            ' grp.Freq is passed without a Nothing check. Both frequency classes
                            ' here answer No for a Nothing argument, so a group whose Freq is
                            ' Nothing gives No rather than Unknown.
                            eApplies = .Applies(grp.Freq)
                        End If
                    End With
                ElseIf TypeOf itm Is iScopeEmission Then
                    With CType(itm, iScopeEmission)
                        ' Emission items need at least the group, because when only the group is
                        ' known they are tested against the group's emissions.
                        If grp Is Nothing Then
                            eApplies = enumScopeApplies.Unknown
                        Else
                            ' With only the group known, the group's emissions are tried in turn
                            ' and the first Yes wins. If none answers Yes, the answer of the last
                            ' emission tried stands. An empty Emissions list leaves Unknown.
                            If em Is Nothing Then
                                'return yes if at least one emision applies
                                eApplies = enumScopeApplies.Unknown
                                ' Example: a group holds emissions A and B. If A answers No and B
                                ' answers Yes, the result is Yes. If both answer No, it is No. The
                                ' emission classes here return only Yes or No, so a non-empty
                                ' Emissions list never leaves Unknown.
                                For Each em1 As Coordination.Data.cEmissionData In grp.Emissions
                                    eApplies = .Applies(em1)
                                    ' Stopping at the first Yes keeps eApplies at Yes. Without the
                                    ' Exit For, a later emission answering No would overwrite it.
                                    If eApplies = enumScopeApplies.Yes Then Exit For
                                Next
                            Else
                                ' When the object is itself an emission, only that emission is
                                ' tested. Its sibling emissions in the same group play no part.
                                eApplies = .Applies(em)
                            End If
                        End If
                    End With

                ElseIf TypeOf itm Is iScopeAssociatedEarthStation Then
                    With CType(itm, iScopeAssociatedEarthStation)
                        ' Earth station items follow the same rule as emission items: with no
                        ' group there is no decision, and the answer is Unknown.
                        If grp Is Nothing Then
                            eApplies = enumScopeApplies.Unknown
                        Else
                            ' Same rule as for emissions. The first associated earth station
                            ' answering Yes wins. Otherwise the last one tried decides, and an
                            ' empty AssociatedEarthStations list leaves Unknown.
                            If aes Is Nothing Then
                                'return yes if at least one AES applies
                                eApplies = enumScopeApplies.Unknown
                                ' Example: if station S1 answers No and S2 answers Yes, the result
                                ' is Yes. If S1 answers Yes, the loop stops before S2 is asked.
                                ' The earth station classes here answer only Yes or No.
                                For Each aes1 As Coordination.Data.cAssociatedEarthStationData In grp.AssociatedEarthStations
                                    eApplies = .Applies(aes1)
                                    ' As with emissions, leaving at the first Yes stops a later No
                                    ' from replacing it.
                                    If eApplies = enumScopeApplies.Yes Then Exit For
                                Next
                            Else
                                ' An earth station passed in directly is judged alone, without its
                                ' sibling stations.
                                eApplies = .Applies(aes)
                            End If
                        End If
                    End With

                End If
                ' Yes needs no handling; the loop simply continues to the next item.
                Select Case eApplies
                    ' Unknown is remembered rather than returned, because a later item may still
                    ' answer No, and No outranks Unknown.
                    Case enumScopeApplies.Unknown
                        bUnknown = True
                    Case enumScopeApplies.No
                        ' A No ends the whole list. The items after it are never evaluated, so
                        ' their Applies methods are not called.
                        Return enumScopeApplies.No
                End Select
            Next
            ' Reached only when no item answered No.
            If bUnknown Then
                ' Example: [Beam Name equals X, Emission Type equals Y] tested against a beam
                ' named X. The name item gives Yes. The emission item has no group and gives
                ' Unknown. The list therefore gives Unknown.
                Return enumScopeApplies.Unknown
            Else
                ' Every item answered Yes, or the list was empty.
                Return enumScopeApplies.Yes
            End If
        End Function
        ''' <summary>
        ''' Narrows the full range by every frequency item, so the result is the intersection of all
        ''' of them. Items of other levels are ignored, and a list with no frequency items returns
        ''' Frequencies.FullRange.
        ''' </summary>
        Public Function ToFrequencies() As Frequencies
            Dim ret As Frequencies
            ' Starting value of the fold. Each frequency item then narrows it once, in list order.
            ret = Frequencies.FullRange
            For Each itm As iScope In Me
                If TypeOf itm Is iScopeFrequency Then
                    ' The TypeOf test above guarantees this cast succeeds, so non-frequency items
                    ' never reach it.
                    Dim f As Frequencies = (CType(itm, iScopeFrequency).ToFrequencies)
                    ' Nothing from an item means it sets no frequency limit, so it is skipped
                    ' rather than intersected.
                    If f IsNot Nothing Then
                        ' Example: an equals band item of 10700..12750 MHz, followed by a
                        ' doesnotequal range item of 11700..12200 MHz. Intersecting leaves
                        ' 10700..11700 and 12200..12750 MHz.
                        ret = ret.Intersect(f)
                    End If
                End If
            Next
            ' A list with only non-frequency items, or whose frequency items all return Nothing,
            ' gets the starting value back unchanged.
            Return ret
        End Function
        Public Overrides Function ToString() As String
            ' The texts are collected first, so the empty case can be detected before anything is
            ' joined.
            Dim lst As New List(Of String)
            For Each itm As iScope In Me
                ' Each criterion's ToString gives its Title, the OperatorToString text and its
                ' value, separated by single spaces. The joined text therefore reads as one clause
                ' per criterion.
                lst.Add(itm.ToString)
            Next
            ' An empty list matches everything in Applies, hence "(all)".
            If lst.Count = 0 Then
                Return "(all)"
            Else
                ' Joined with ", " rather than ItemSeparator. This text is built for display only;
                ' nothing in this file reads it back.
                Return Strings.Join(lst.ToArray, ", ")
            End If
        End Function
        ''' <summary>
        ''' ScopeList is itself a List(Of iScope), so Me fits the copy constructor's parameter.
        ''' Clone returns a ScopeList, not an iScope, because the list is not a criterion itself.
        ''' </summary>
        Public Function Clone() As ScopeList
            Return New ScopeList(Me) 'here we use the copy constructor to make the needed deep copy
        End Function
    End Class

    ''' <summary>
    ''' Notice-level criterion on the notification reason, compared as an enum with equals or
    ''' doesnotequal.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeNotificationReason
        Implements iScope, iScopeNotice
        ''' <summary>
        ''' The initializer sets equals. The constructor then sets typOperator again from its
        ''' optional argument, which also defaults to equals.
        ''' </summary>
        Public Property typOperator As ZendaDor.SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        ''' <summary>
        ''' Title is settable, and every ToString starts with it. Changing it changes the display
        ''' text but never the result of Applies.
        ''' </summary>
        Public Property Title As String = "Notification Reason" Implements iScope.Title
        ''' <summary>
        ''' Held as the enum itself. Value boxes it on every read.
        ''' </summary>
        Private Data As FilingData.NoticeData.typNotificationReason
        ''' <summary>
        ''' Accepts the enum itself or its text. Text goes through the enum's TypeConverter, the
        ''' same converter that ToString and AcceptableValues use, so any entry from
        ''' AcceptableValues can be set back.
        ''' </summary>
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returns the boxed enum, not its text, even when the value was set from text.
                Return Data
            End Get
            Set(value As Object)
                ' TypeOf on a boxed value matches only this exact enum type. An Integer holding a
                ' member's numeric value is not accepted here and reaches the final Else.
                If TypeOf value Is FilingData.NoticeData.typNotificationReason Then
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' The enum's converter does the parsing, so the accepted text is the form that
                    ' ConvertToString produces in ToString and AcceptableValues.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.NoticeData.typNotificationReason)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.NoticeData.typNotificationReason Then
                        ' converted is a boxed Object, and this assignment unboxes it into Data.
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Also reached for Nothing, because TypeOf of Nothing is False for every type.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Neither argument is checked against Operators or AcceptableValues. An operator that
        ''' Applies does not handle just makes Applies answer No.
        ''' </summary>
        Public Sub New(ByVal obj As FilingData.NoticeData.typNotificationReason, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub

        Public Overrides Function ToString() As String
            ' Data is an enum value and never Nothing, so the converter lookup always has a value
            ' to work from.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        ''' <summary>
        ''' obj Nothing, or an operator not handled below, gives No, never Unknown.
        ''' ScopeList.Applies produces Unknown itself before it calls here.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cNoticeData) As enumScopeApplies Implements iScopeNotice.Applies
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Yes only when the notice's NotificationReason Equals Data. Any other
                        ' member gives No under equals.
                        If obj.NotificationReason.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    ' doesnotbeginwith is handled like doesnotequal here, although Operators does
                    ' not offer it.
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith
                        ' Same comparison as for equals with the answers swapped, so the two
                        ' operators always give opposite results for the same notice.
                        If obj.NotificationReason.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Reached for a Nothing notice and for any operator outside the two Cases, such as
            ' contains.
            Return enumScopeApplies.No
        End Function
        ''' <summary>
        ''' Data is an enum, so passing it to the constructor copies it completely.
        ''' </summary>
        Public Function Clone() As iScope Implements iScope.Clone
            Return New ScopeNotificationReason(Data, typOperator)
        End Function


        ''' <summary>
        ''' A fresh list on every call, so a caller may change or sort it without affecting later
        ''' calls.
        ''' </summary>
        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        ''' <summary>
        ''' Returns converter text, not enum values. The Value setter and ValidateValue accept that
        ''' text.
        ''' </summary>
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Enum.GetValues returns the members sorted by underlying value, so the list follows
            ' that order rather than declaration order.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.NoticeData.typNotificationReason)).GetEnumerator
            While x.MoveNext
                ' Current is typed Object. Assigning it to k unboxes it to the enum.
                Dim k As FilingData.NoticeData.typNotificationReason = x.Current
                ' The converter's text for the member is stored, which is the form that the Value
                ' setter and ValidateValue parse back.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        ''' <summary>
        ''' Runs the Value setter's checks without storing anything. strError is written only when
        ''' returning False and is left as passed in on success.
        ''' </summary>
        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' An enum of this exact type passes at once, as it does in the setter.
            If TypeOf obj Is FilingData.NoticeData.typNotificationReason Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Same converter call as the setter. True here therefore means the setter would
                ' take this value without raising ScopeException.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.NoticeData.typNotificationReason)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.NoticeData.typNotificationReason Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Nothing and every type other than the enum or String land here, since TypeOf of
                ' Nothing is False.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Notice-level criterion on the plan ID, handled exactly like ScopeNotificationReason.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopePlanID
        Implements iScope, iScopeNotice
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its own optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Plan ID" Implements iScope.Title
        ''' <summary>
        ''' The plan ID enum value that Applies compares against the notice's PlanID.
        ''' </summary>
        Private Data As FilingData.NoticeData.typPlanID
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the boxed enum, never as its text.
                Return Data
            End Get
            Set(value As Object)
                ' Enum or its converter text, the same form AcceptableValues lists.
                If TypeOf value Is FilingData.NoticeData.typPlanID Then
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Parsed with the enum's converter, which matches what ToString and
                    ' AcceptableValues print.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.NoticeData.typPlanID)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.NoticeData.typPlanID Then
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Nothing and numeric values end here. An Integer equal to a member's value is
                    ' still rejected.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The operator is stored without being checked against Operators.
        ''' </summary>
        Public Sub New(ByVal obj As FilingData.NoticeData.typPlanID, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        ''' <summary>
        ''' obj Nothing or an unhandled operator gives No, not Unknown.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cNoticeData) As enumScopeApplies Implements iScopeNotice.Applies
            ' A Nothing notice skips the Select and ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Equals compares the notice's PlanID with Data. Only the same member
                        ' gives Yes.
                        If obj.PlanID.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    ' doesnotbeginwith is handled like doesnotequal, although Operators does not
                    ' offer it.
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith
                        ' The inverse of the equals case for the same notice.
                        If obj.PlanID.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Catches Nothing and every operator outside the two Cases, so a plan criterion set to
            ' contains never matches.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' The converter text here is the same text that AcceptableValues lists for this
            ' member.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Data is an enum value and typOperator an enum, so the new instance shares no state
            ' with this one.
            Return New ScopePlanID(Data, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list on each call. Changes made to it by a caller do not reach later calls.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Members come out in order of underlying value, as Enum.GetValues sorts them.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.NoticeData.typPlanID)).GetEnumerator
            While x.MoveNext
                Dim k As FilingData.NoticeData.typPlanID = x.Current
                ' Each entry is in text form, so a chosen entry can be assigned straight to Value.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            If TypeOf obj Is FilingData.NoticeData.typPlanID Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Mirrors the setter's parse, so True means the setter would store the value.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.NoticeData.typPlanID)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.NoticeData.typPlanID Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Also reached for Nothing.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Notice-level criterion on the satellite network name with the eight text operators listed in
    ''' Operators.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeSatelliteNetworkName
        Implements iScope, iScopeNotice
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Satellite Network Name" Implements iScope.Title
        ''' <summary>
        ''' The text compared against the notice's SatelliteNetworkName. It is Nothing if the
        ''' constructor was given Nothing.
        ''' </summary>
        Private Data As String
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the stored String, exactly as set.
                Return Data
            End Get
            Set(value As Object)
                ' Any value is stored as its ToString, so there is no type check here. value must
                ' not be Nothing.
                Data = value.ToString
            End Set
        End Property
        ''' <summary>
        ''' obj is stored as given. A Nothing obj leaves Data Nothing, and ToString then cannot
        ''' print it, because it calls Value.ToString.
        ''' </summary>
        Public Sub New(ByVal obj As String, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub

        Public Overrides Function ToString() As String
            ' Value here is Data, so the display shows the raw pattern text without any quoting.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        ''' <summary>
        ''' obj Nothing or an operator outside the eight below gives No.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cNoticeData) As enumScopeApplies Implements iScopeNotice.Applies
            ' A Nothing notice skips straight to the final No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    ' Data is spliced into a Like pattern. For beginswith, "AB" becomes "AB*",
                    ' which matches "ABC" but not "XAB". Any *, ?, # or [ ] inside Data act as
                    ' pattern characters, not literals. Like and = both follow the file's Option
                    ' Compare setting, which decides case sensitivity.
                    Case SQL.Search.SQLCriteria.typCompOperator.beginswith
                        ' Example: with an empty Data the pattern is "*", which matches every
                        ' name, so beginswith is always Yes and doesnotbeginwith always No. A
                        ' Nothing Data concatenates as empty text and behaves the same way.
                        If obj.SatelliteNetworkName Like (Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.contains
                        ' Example: Data "SAT" gives "*SAT*", which matches "MYSAT-1" and also
                        ' "SAT" itself, since * also matches zero characters.
                        If obj.SatelliteNetworkName Like ("*" & Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith
                        ' Same pattern as beginswith with the answers swapped.
                        If obj.SatelliteNetworkName Like (Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotcontain
                        ' An unclosed [ in Data makes the pattern invalid, and Like then raises an
                        ' error instead of returning a result.
                        If obj.SatelliteNetworkName Like ("*" & Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotendwith
                        ' Example: Data "-1" gives "*-1", so "NET-1" answers No and "NET-10"
                        ' answers Yes.
                        If obj.SatelliteNetworkName Like ("*" & Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' equals and doesnotequal use = rather than Like, so pattern characters in
                        ' Data are taken literally for these two operators only.
                        If obj.SatelliteNetworkName = Data Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' VB's = treats a Nothing string as empty, so a notice with no name equals
                        ' an empty Data.
                        If obj.SatelliteNetworkName = Data Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.endswith
                        ' endswith builds the same "*" & Data pattern as doesnotendwith, so the
                        ' two operators always answer opposite ways.
                        If obj.SatelliteNetworkName Like ("*" & Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                End Select
            End If
            ' Reached for a Nothing notice and for any operator outside the eight Cases.
            Return enumScopeApplies.No
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' The clone may hold the same String, because setting Value replaces Data with a new
            ' string rather than altering it.
            Return New ScopeSatelliteNetworkName(Data, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' Offers all eight operators that Applies handles, in the same order as the other name
            ' criteria.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.beginswith, SQL.Search.SQLCriteria.typCompOperator.contains, SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith,
                                                                        SQL.Search.SQLCriteria.typCompOperator.doesnotcontain, SQL.Search.SQLCriteria.typCompOperator.doesnotendwith, SQL.Search.SQLCriteria.typCompOperator.doesnotequal,
                                                                        SQL.Search.SQLCriteria.typCompOperator.endswith, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        ''' <summary>
        ''' Nothing tells callers that any text is allowed.
        ''' </summary>
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Return Nothing
        End Function

        ''' <summary>
        ''' Only a String passes, although the setter would take any value's ToString.
        ''' </summary>
        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            If TypeOf obj Is String Then
                Return True
            Else
                ' Nothing fails here as well. The setter would throw on Nothing, since it calls
                ' ToString.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Notice-level criterion on the orbital position, held as a Single.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeOrbitalPosition
        Implements iScope, iScopeNotice
        Public Property Title As String = "Orbital Position" Implements iScope.Title
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        ''' <summary>
        ''' Compared with Equals against the notice's OrbitalPosition, and held at Single precision.
        ''' </summary>
        Private Data As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as a boxed Single.
                Return Data
            End Get
            Set(value As Object)
                ' A Single is stored directly. Text is parsed with Single.TryParse under the
                ' current culture, so its decimal separator must match that culture.
                If TypeOf value Is Single Then
                    ' Only a boxed Single is taken directly. A Double such as 19.2 or an Integer
                    ' such as 19 is neither Single nor String, so it throws.
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Example: under a culture whose group separator is ",", the text "19,2"
                    ' parses. TryParse allows thousands separators by default and reads it as 192,
                    ' not as 19.2.
                    Dim f As Single
                    ' value is an Object here and is converted to String implicitly for TryParse.
                    If Single.TryParse(value, f) Then
                        ' f is assigned only when TryParse succeeds, so a failed parse leaves Data
                        ' as it was.
                        Data = f
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        ''' <summary>
        ''' No range check is made on obj, so any Single is stored.
        ''' </summary>
        Public Sub New(ByVal obj As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub

        Public Overrides Function ToString() As String
            ' Value.ToString formats the Single in the current culture, the same culture the
            ' setter parses with, so the text reads back on the same machine.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Nothing, so any number may be entered rather than one from a list.
            Return Nothing
        End Function
        Public Function Applies(obj As Coordination.Data.cNoticeData) As enumScopeApplies Implements iScopeNotice.Applies
            ' A Nothing notice gives No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Compared with Equals, so there is no tolerance: only an exactly equal
                        ' position matches.
                        If obj.OrbitalPosition.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    ' doesnotbeginwith is handled like doesnotequal.
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith
                        ' Example: with Data 19.2, a notice whose OrbitalPosition Equals 19.2
                        ' gives No here, and a notice at any other position gives Yes.
                        If obj.OrbitalPosition.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Also reached for a Nothing notice and for operators such as contains.
            Return enumScopeApplies.No
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Both fields are value types, so the clone holds no state in common with this
            ' instance.
            Return New ScopeOrbitalPosition(Data, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call, so callers may change it freely.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function

        ''' <summary>
        ''' Same checks as the setter, including the current-culture parse of text.
        ''' </summary>
        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Matches the setter: a boxed Single passes, and other numeric types do not.
            If TypeOf obj Is Single Then
                Return True
            ElseIf TypeOf obj Is String Then
                Dim f As Single
                ' Same TryParse call as the setter, so the same texts pass, including ones with
                ' group separators.
                If Single.TryParse(obj, f) Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Nothing and values that are neither Single nor String.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Beam-level criterion on the emission direction of a beam.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeDirection
        Implements iScope, iScopeBeam
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Direction" Implements iScope.Title
        ''' <summary>
        ''' The direction enum compared against the beam's Direction.
        ''' </summary>
        Private Data As FilingData.BeamData.typEmissionDirection
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the boxed enum, not its text.
                Return Data
            End Get
            Set(value As Object)
                ' Enum or its converter text, as listed by AcceptableValues.
                If TypeOf value Is FilingData.BeamData.typEmissionDirection Then
                    ' Only this exact enum type matches. A boxed Integer does not.
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Parsed with the enum's converter, so the texts from AcceptableValues are
                    ' accepted back.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.BeamData.typEmissionDirection)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.BeamData.typEmissionDirection Then
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Nothing also lands here, since TypeOf of Nothing is False.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        Public Sub New(ByVal obj As FilingData.BeamData.typEmissionDirection, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            ' Sets the property, so no check against Operators happens here either.
            typOperator = _typOperator
            Data = obj
        End Sub
        ''' <summary>
        ''' Unlike the notice-level enum criteria, doesnotbeginwith is not handled here and falls
        ''' through to No.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cBeamData) As enumScopeApplies Implements iScopeBeam.Applies
            ' A Nothing beam ends in No. ScopeList.Applies calls this only after ruling out a
            ' Nothing beam.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Yes only when the beam's Direction Equals Data.
                        If obj.Direction.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' The inverse of equals for the same beam.
                        If obj.Direction.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Reached for Nothing and for every operator outside the two Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Converter text, the same form that AcceptableValues lists.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' The enum value and the operator are copied into a new instance.
            Return New ScopeDirection(Data, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Members come out sorted by underlying value.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.BeamData.typEmissionDirection)).GetEnumerator
            While x.MoveNext
                Dim k As FilingData.BeamData.typEmissionDirection = x.Current
                ' Stored as converter text, the form that the setter reads.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            If TypeOf obj Is FilingData.BeamData.typEmissionDirection Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Mirrors the setter, so True means the setter would accept this value.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.BeamData.typEmissionDirection)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.BeamData.typEmissionDirection Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Beam-level criterion: is the beam gain inside Minimum..Maximum.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeBeamGainRange
        Implements iScope, iScopeBeam
        ''' <summary>
        ''' equals means inside the range and doesnotequal means outside it. No other operator is
        ''' offered.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Beam Gain Range" Implements iScope.Title
        ''' <summary>
        ''' Lower bound, inclusive. It is set by the constructor or by the first part of the
        ''' setter's text.
        ''' </summary>
        Private Minimum As Single
        ''' <summary>
        ''' Upper bound, inclusive. It is not required to be at least Minimum.
        ''' </summary>
        Private Maximum As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' Text form "min..max" in the current culture. Minimum 30 and Maximum 45.5 read
                ' "30..45.5" where "." is the decimal separator. The setter reads the same form
                ' back.
                Return Minimum.ToString & TextSeparator & Maximum.ToString
            End Get
            Set(value As Object)
                ' Exactly two parts are required, so "30..45..50" and "30" are both rejected.
                Dim lst As List(Of String) = Split(value.ToString, TextSeparator).ToList
                ' Example: "30..45.5" splits into "30" and "45.5". "1...2" splits at the first
                ' ".." into "1" and ".2", giving 1..0.2. ".." alone gives two empty parts and
                ' fails as an invalid minimum.
                If lst.Count = 2 Then
                    Dim f As Single
                    ' TryParse uses the current culture and allows surrounding spaces, so "30 ..
                    ' 45" parses as 30 and 45.
                    If Single.TryParse(lst(0), f) Then
                        ' Minimum is stored before Maximum is parsed, so a bad maximum throws
                        ' after Minimum has already changed.
                        Minimum = f
                        ' f is reused and now takes the maximum.
                        If Single.TryParse(lst(1), f) Then
                            Maximum = f
                        Else
                            Throw New ScopeException("Invalid maximum value specified")
                        End If
                    Else
                        Throw New ScopeException("Invalid minimum value specified")
                    End If
                Else
                    ' One-part text such as "30", and text with two separators, both land here.
                    Throw New ScopeException("Invalid range specified")
                End If

            End Set
        End Property
        ''' <summary>
        ''' min and max are stored as given; nothing here orders them.
        ''' </summary>
        Public Sub New(ByVal min As Single, ByVal max As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            ' The operator is set first and is not checked against Operators.
            Me.typOperator = _typOperator
            Minimum = min
            Maximum = max
        End Sub
        Public Function Applies(obj As Coordination.Data.cBeamData) As enumScopeApplies Implements iScopeBeam.Applies
            ' A Nothing beam ends in No.
            If obj IsNot Nothing Then
                ' Gain is nullable. A missing value is handled in the Else branch below.
                If obj.Gain.HasValue Then
                    Select Case typOperator
                        Case SQL.Search.SQLCriteria.typCompOperator.equals
                            ' Both bounds are inclusive. With 30..45.5, gains of 30 and 45.5 are
                            ' both Yes under equals. If Minimum is above Maximum nothing lies
                            ' inside, so equals is always No and doesnotequal always Yes.
                            If obj.Gain.Value >= Minimum AndAlso
                                obj.Gain.Value <= Maximum Then
                                ' Example: with range 30..45.5, a gain of 29.9 or of 46 gives No
                                ' here.
                                Return enumScopeApplies.Yes
                            Else
                                Return enumScopeApplies.No
                            End If
                        ' The inverse of equals for a beam that has a gain: 29.9 and 46 answer Yes
                        ' here.
                        Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                            If obj.Gain.Value >= Minimum AndAlso
                                obj.Gain.Value <= Maximum Then
                                Return enumScopeApplies.No
                            Else
                                Return enumScopeApplies.Yes
                            End If
                    End Select
                Else
                    ' A beam without a gain answers No under both operators, not Unknown, so a
                    ' doesnotequal range also drops it.
                    Return enumScopeApplies.No
                End If
            End If
            ' Reached for a Nothing beam or for an operator other than the two Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Value.ToString is the getter's "min..max" text, so the display reads Beam Gain
            ' Range, then the operator text, then for example 30..45.5.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Minimum and Maximum are Singles, so the clone shares nothing with this instance.
            Return New ScopeBeamGainRange(Minimum, Maximum, typOperator)
        End Function


        ''' <summary>
        ''' A new list per call.
        ''' </summary>
        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Nothing, because the value is free "min..max" text rather than a choice from a list.
            Return Nothing
        End Function

        ''' <summary>
        ''' Only text in min..max form passes, while the setter would take any value's ToString.
        ''' Unlike the setter, nothing is stored.
        ''' </summary>
        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            If TypeOf obj Is String Then
                ' Same split as the setter, so the same texts pass and fail.
                Dim lst As List(Of String) = Split(obj.ToString, TextSeparator).ToList
                If lst.Count = 2 Then
                    Dim f As Single
                    ' The same f takes both parts. Only success matters here, and nothing is kept.
                    If Single.TryParse(lst(0), f) Then
                        If Single.TryParse(lst(1), f) Then
                            Return True
                        Else
                            ' The message matches the one the setter would throw for the same
                            ' text.
                            strError = "Invalid maximum value specified"
                        End If
                    Else
                        strError = "Invalid minimum value specified"
                    End If
                Else
                    ' Example: "30" or "30..40..50" lands here.
                    strError = "Invalid range specified"
                End If
            Else
                ' Nothing lands here too.
                strError = "Value of incorrect type"
            End If
            ' Every failure path falls through to here after strError has been set.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Beam-level criterion on the beam name, with the same eight text operators as the network
    ''' name.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeBeamName
        Implements iScope, iScopeBeam
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Beam Name" Implements iScope.Title
        ''' <summary>
        ''' Pattern text or literal text matched against the beam's Name, depending on the operator.
        ''' </summary>
        Private Data As String
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returns the raw String as stored.
                Return Data
            End Get
            Set(value As Object)
                ' Stored as ToString of any value; value must not be Nothing.
                Data = value.ToString
            End Set
        End Property
        ''' <summary>
        ''' Stored as given. A Nothing obj makes ToString throw, because it calls Value.ToString.
        ''' </summary>
        Public Sub New(ByVal obj As String, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        Public Function Applies(obj As Coordination.Data.cBeamData) As enumScopeApplies Implements iScopeBeam.Applies
            ' A Nothing beam ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.beginswith
                        ' Data becomes part of a Like pattern, so *, ?, # and [ ] in it act as
                        ' wildcards.
                        If obj.Name Like (Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.contains
                        ' Example: Data "SPOT" gives "*SPOT*", which matches "SPOT1" and
                        ' "EU-SPOT". An empty Data gives "**", which matches every name.
                        If obj.Name Like ("*" & Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith
                        ' The inverse of beginswith: a name that the Data & "*" pattern matches
                        ' answers No.
                        If obj.Name Like (Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotcontain
                        ' The inverse of contains. With an empty Data, every beam answers No.
                        If obj.Name Like ("*" & Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotendwith
                        ' Example: Data "_R" gives "*_R", so "UP_R" answers No and "UP_T" answers
                        ' Yes.
                        If obj.Name Like ("*" & Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' = here, so pattern characters in Data are literal for equals and
                        ' doesnotequal.
                        If obj.Name = Data Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' A beam whose Name is Nothing equals an empty Data, as = treats Nothing
                        ' as an empty string.
                        If obj.Name = Data Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.endswith
                        ' Same "*" & Data pattern as doesnotendwith, with the answers the other
                        ' way round.
                        If obj.Name Like ("*" & Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                End Select
            End If
            ' Reached for a Nothing beam or for an operator outside the eight Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' The raw Data appears in the display text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Setting Value later replaces Data rather than changing the string, so the clone and
            ' this instance stay apart.
            Return New ScopeBeamName(Data, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' All eight text operators that Applies handles.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.beginswith, SQL.Search.SQLCriteria.typCompOperator.contains, SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith,
                                                                        SQL.Search.SQLCriteria.typCompOperator.doesnotcontain, SQL.Search.SQLCriteria.typCompOperator.doesnotendwith, SQL.Search.SQLCriteria.typCompOperator.doesnotequal,
                                                                        SQL.Search.SQLCriteria.typCompOperator.endswith, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Nothing, because any text may be entered.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes.
            If TypeOf obj Is String Then
                Return True
            Else
                ' Nothing and every non-String value fail here.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Group-level criterion on polarisation, equals or doesnotequal on the enum.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopePolarisation
        Implements iScope, iScopeGroup
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Polarisation" Implements iScope.Title
        ''' <summary>
        ''' The polarisation enum compared with the group's Polarization.
        ''' </summary>
        Private Data As FilingData.GroupData.typPolarisation
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the boxed enum.
                Return Data
            End Get
            Set(value As Object)
                ' Enum or its converter text, as listed by AcceptableValues.
                If TypeOf value Is FilingData.GroupData.typPolarisation Then
                    ' Only this exact enum type matches.
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Converter parsing, so the texts from AcceptableValues are accepted.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.GroupData.typPolarisation)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.GroupData.typPolarisation Then
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Nothing and other types land here.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        Public Sub New(ByVal obj As FilingData.GroupData.typPolarisation, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            ' No check against Operators is made.
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        ''' <summary>
        ''' obj Nothing or an unhandled operator gives No.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cGroupData) As enumScopeApplies Implements iScopeGroup.Applies
            ' A Nothing group ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Yes only when the group's Polarization Equals Data.
                        If obj.Polarization.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' The inverse of equals for the same group.
                        If obj.Polarization.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Also reached for operators such as contains.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Converter text for the member.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' The enum value and the operator are copied into the new instance.
            Return New ScopePolarisation(Data, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Members come out sorted by underlying value.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.GroupData.typPolarisation)).GetEnumerator
            While x.MoveNext
                Dim k As FilingData.GroupData.typPolarisation = x.Current
                ' Text form, which the setter reads back.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' The exact enum type passes at once.
            If TypeOf obj Is FilingData.GroupData.typPolarisation Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Mirrors the setter's parse.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.GroupData.typPolarisation)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.GroupData.typPolarisation Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Nothing and other types.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Group-level criterion on the findings of conformity, equals or doesnotequal on the enum.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeFindingsConformityWithRR
        Implements iScope, iScopeGroup
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Findings Conformity with RR" Implements iScope.Title
        ''' <summary>
        ''' The enum value compared with the group's FindingsConfirmityWithRR.
        ''' </summary>
        Private Data As FilingData.GroupData.typFindingsConformityWithRR
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the boxed enum, not as its text.
                Return Data
            End Get
            Set(value As Object)
                ' Enum or its converter text, as listed by AcceptableValues.
                If TypeOf value Is FilingData.GroupData.typFindingsConformityWithRR Then
                    ' Only this exact enum type is taken directly.
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Text goes through the enum's converter, the same one that produces the
                    ' AcceptableValues entries.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.GroupData.typFindingsConformityWithRR)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.GroupData.typFindingsConformityWithRR Then
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Nothing and any other type end here.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        Public Sub New(ByVal obj As FilingData.GroupData.typFindingsConformityWithRR, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            ' The operator is stored without being checked against Operators.
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        ''' <summary>
        ''' obj Nothing or an unhandled operator gives No.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cGroupData) As enumScopeApplies Implements iScopeGroup.Applies
            ' A Nothing group ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Yes only when the group's FindingsConfirmityWithRR Equals Data.
                        If obj.FindingsConfirmityWithRR.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' The inverse of equals, so the two operators split every group between
                        ' them.
                        If obj.FindingsConfirmityWithRR.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Reached for Nothing and for any operator outside the two Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Converter text, matching the AcceptableValues entries.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' The enum value and the operator go into a new instance.
            Return New ScopeFindingsConformityWithRR(Data, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Members come out sorted by underlying value.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.GroupData.typFindingsConformityWithRR)).GetEnumerator
            While x.MoveNext
                Dim k As FilingData.GroupData.typFindingsConformityWithRR = x.Current
                ' Text form, which the setter parses back.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' The exact enum type passes.
            If TypeOf obj Is FilingData.GroupData.typFindingsConformityWithRR Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Same converter call as the setter, so True means the setter accepts the value.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.GroupData.typFindingsConformityWithRR)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.GroupData.typFindingsConformityWithRR Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Nothing and other types fail.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Group-level criterion testing membership of one service class in the group's ServiceClasses.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeServiceClass
        Implements iScope, iScopeGroup
        ''' <summary>
        ''' The default is contains, not equals, because ServiceClasses is a collection and the test
        ''' is membership.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.contains Implements iScope.typOperator
        Public Property Title As String = "Service Class" Implements iScope.Title
        ''' <summary>
        ''' The single service class that is looked for in the group's ServiceClasses collection.
        ''' </summary>
        Private Data As FilingData.ServiceClassData.typClass
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the boxed enum.
                Return Data
            End Get
            Set(value As Object)
                ' Enum or its converter text, as listed by AcceptableValues.
                If TypeOf value Is FilingData.ServiceClassData.typClass Then
                    ' Only this exact enum type is taken directly.
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Text is parsed with the enum's converter, the form that AcceptableValues
                    ' lists.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.ServiceClassData.typClass Then
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Nothing and other types land here.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The optional operator defaults to contains here, matching the property initializer
        ''' above.
        ''' </summary>
        Public Sub New(ByVal obj As FilingData.ServiceClassData.typClass, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.contains)
            Me.typOperator = _typOperator
            Data = obj
        End Sub

        ''' <summary>
        ''' Only contains and doesnotcontain are handled. equals, or obj Nothing, gives No.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cGroupData) As enumScopeApplies Implements iScopeGroup.Applies
            ' A Nothing group ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.contains
                        ' Example: for a group listing classes A and B, contains A is Yes and
                        ' contains C is No. With an empty ServiceClasses, contains is No and
                        ' doesnotcontain is Yes. ServiceClasses must not be Nothing, since
                        ' Contains is called on it.
                        If obj.ServiceClasses.Contains(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotcontain
                        ' The inverse of contains for the same group.
                        If obj.ServiceClasses.Contains(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            Return enumScopeApplies.No
        End Function

        Public Overrides Function ToString() As String
            ' Converter text for the member.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' The enum value and the operator go into a new instance.
            Return New ScopeServiceClass(Data, typOperator)
        End Function
        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' Only the two membership operators are offered, unlike the equals and doesnotequal
            ' pair of the other enum criteria.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.contains, SQL.Search.SQLCriteria.typCompOperator.doesnotcontain})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Members come out sorted by underlying value.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.ServiceClassData.typClass)).GetEnumerator
            While x.MoveNext
                Dim k As FilingData.ServiceClassData.typClass = x.Current
                ' Text form, which the setter reads back.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' The exact enum type passes.
            If TypeOf obj Is FilingData.ServiceClassData.typClass Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Mirrors the setter's converter parse.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.ServiceClassData.typClass)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.ServiceClassData.typClass Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Nothing and other types fail.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Frequency criterion: does the group's frequency set overlap a configured band.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeFrequencyBand
        Implements iScope, iScopeFrequency
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Frequency Band" Implements iScope.Title
        ''' <summary>
        ''' The band whose ToFrequency gives the range that Applies and ToFrequencies work with.
        ''' </summary>
        Private Data As FrequencyBands.Band
        ''' <summary>
        ''' Only a Band instance is accepted, never text. AcceptableValues returns Band objects, so
        ''' any entry of that list can be assigned straight back.
        ''' </summary>
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returns the Band itself rather than text, unlike the enum criteria.
                Return Data
            End Get
            Set(value As Object)
                If TypeOf value Is FrequencyBands.Band Then
                    ' Assigned as given.
                    Data = value
                Else
                    ' Text, such as a band's displayed name, is rejected here.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        Public Sub New(ByVal obj As FrequencyBands.Band, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            ' Any Band is stored, whether or not it appears in the configured list.
            Data = obj
        End Sub
        Public Function Applies(obj As Frequencies) As enumScopeApplies Implements iScopeFrequency.Applies
            ' A Nothing frequency set gives No. ScopeList.Applies passes grp.Freq without checking
            ' it.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Yes when any part of the group's frequencies overlaps the band, not only
                        ' when the group lies wholly inside it.
                        If obj.IsOverlap(Data.ToFrequency) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' Here doesnotequal asks whether any part of obj lies outside the band,
                        ' not whether obj misses the band. A group straddling a band edge is Yes
                        ' under both operators. Only a group wholly inside the band answers No.
                        ' Example: band 10700..12750 MHz and group 12500..13000 MHz. The group
                        ' overlaps the band, so equals is Yes. Its 12750..13000 part lies outside,
                        ' so doesnotequal is also Yes.
                        If (Frequencies.FullRange.Except(Data.ToFrequency)).IsOverlap(obj) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                End Select
            End If
            ' Also reached for operators such as contains.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' GetConverter(Data) needs a non-Nothing Data. Without a converter attribute on Band,
            ' the default converter falls back to Band's ToString.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            Return New ScopeFrequencyBand(Data, typOperator)
        End Function
        ''' <summary>
        ''' equals gives the band's own range and doesnotequal everything except the band. Any other
        ''' operator gives Nothing, which ScopeList.ToFrequencies skips.
        ''' </summary>
        Public Function ToFrequencies() As Frequencies Implements iScopeFrequency.ToFrequencies
            Select Case typOperator
                Case SQL.Search.SQLCriteria.typCompOperator.equals
                    ' A new Frequencies holding just the band's range, built with the same False
                    ' and 0 arguments that the range setter uses.
                    Return New Frequencies(New List(Of Frequency) From {Data.ToFrequency}, False, 0)
                Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                    ' Intersected in ScopeList.ToFrequencies, this cuts the band out of the
                    ' result, so a doesnotequal band narrows the list's range.
                    Return Frequencies.FullRange.Except(Data.ToFrequency)
                Case Else
                    Return Nothing
            End Select
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Filled again on every call.
            Dim ret As New List(Of Object)
            ' Built from the bands configured in Options at call time, so the list follows the
            ' current options.
            For Each b As FrequencyBands.Band In Options.Options.FreqBands.Bands
                ret.Add(b)
            Next
            ' Empty when no bands are configured. It is still a list rather than Nothing, so it
            ' does not mean that free input is allowed.
            Return ret
        End Function

        ''' <summary>
        ''' Rejects text, matching the setter, which takes only a Band.
        ''' </summary>
        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Same test as the setter, so True means the setter accepts the value.
            If TypeOf obj Is FrequencyBands.Band Then
                Return True
            Else
                ' Strings fail here, including a band's displayed name.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function
    End Class
    ''' <summary>
    ''' Frequency criterion on an explicit set of ranges in MHz.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeFrequencyRange
        Implements iScope, iScopeFrequency
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Frequency Range" Implements iScope.Title
        ''' <summary>
        ''' The ranges compared with the group's frequencies. This is Nothing if the constructor was
        ''' given Nothing.
        ''' </summary>
        Private Data As Frequencies
        'string representation
        '<MinValue> (MHz) ".." <MaxValue> (MHz), ranges separated by the list separator
        Public Property Value As Object Implements iScope.Value
            Get
                ' The getter always returns text in the form ValueToString builds, never the
                ' Frequencies object, even when a Frequencies was set.
                Return ValueToString()
            End Get
            Set(value As Object)
                ' A Frequencies instance is kept by reference, so later changes the caller makes
                ' to it show up in this criterion.
                If TypeOf value Is Frequencies Then
                    Data = value
                    ' The Return ends the setter, so the String branch below is not tried.
                    Return
                End If
                ' Text is parsed into a fresh list. ValueToString builds the same form.
                If TypeOf value Is String Then
                    ' Collects one Frequency per item of the text.
                    Dim lst As New List(Of Frequency)
                    ' Items are split by ItemSeparator, then each item by "..". With "," as list
                    ' separator, "10700..11700,12500..12750" gives two ranges, 10700..11700 MHz
                    ' and 12500..12750 MHz. An empty string yields one empty item and is rejected
                    ' with "Invalid range specified".
                    Dim lst1 As List(Of String) = Split(value.ToString, ItemSeparator).ToList
                    ' Example: under a culture whose list and group separators are both ",", the
                    ' text "10,700..11,700" splits into "10", "700..11" and "700". The first item
                    ' has no "..", so it fails with "Invalid range specified".
                    For Each s As String In lst1
                        ' Each item is split at every "..", so "10..20..30" has three parts and is
                        ' rejected.
                        Dim lst2 As List(Of String) = Split(s, TextSeparator).ToList
                        ' Exactly two parts are needed. A blank item, such as the one after a
                        ' trailing list separator, has one part and fails.
                        If lst2.Count = 2 Then
                            Dim f As Single
                            ' TryParse only checks the two pieces. Frequency receives the original
                            ' text pieces, converted implicitly, and is told they are MHz.
                            If Single.TryParse(lst2(0), f) Then
                                ' Spaces around the numbers pass TryParse, so "10700 .. 11700" is
                                ' accepted.
                                If Single.TryParse(lst2(1), f) Then
                                    ' The lower piece is given first and the upper second. Nothing
                                    ' here checks that the lower is below the upper.
                                    lst.Add(New Frequency(lst2(0), lst2(1), Frequency.enumType.MHz))
                                Else
                                    Throw New ScopeException("Invalid maximum value specified")
                                End If
                            Else
                                Throw New ScopeException("Invalid minimum value specified")
                            End If
                        Else
                            ' Reached on the first item without exactly two parts. Later items are
                            ' not examined.
                            Throw New ScopeException("Invalid range specified")
                        End If
                    Next
                    ' Data is replaced only after every item has parsed, so a throw part way
                    ' leaves the previous ranges in place.
                    Data = New Frequencies(lst, False, 0)
                    ' The Return ends the setter, so the final Throw is not reached.
                    Return
                End If
                ' Nothing and every type other than Frequencies or String end here.
                Throw New ScopeException("Invalid type")
            End Set
        End Property
        ''' <summary>
        ''' obj is stored as given, Nothing included. ValueToString copes with Nothing, but Clone
        ''' needs a value.
        ''' </summary>
        Public Sub New(ByVal obj As Frequencies, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        ''' <summary>
        ''' obj Nothing or an unhandled operator gives No.
        ''' </summary>
        Public Function Applies(obj As Frequencies) As enumScopeApplies Implements iScopeFrequency.Applies
            ' A Nothing frequency set gives No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Example: Data 10700..11700 MHz and a group at 11500..12000 MHz overlap,
                        ' so equals gives Yes even though the group runs past 11700.
                        If obj.IsOverlap(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' Same rule as ScopeFrequencyBand. doesnotequal is Yes when any part of
                        ' obj lies outside Data, so a group partly inside and partly outside
                        ' matches both operators.
                        If (Frequencies.FullRange.Except(Data)).IsOverlap(obj) Then
                            ' With the same values, the group's 11700..12000 MHz part lies outside
                            ' Data, so doesnotequal is Yes too.
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                End Select
            End If
            ' Also reached for an operator such as contains.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Prints through ValueToString, so an empty or Nothing Data shows as nothing after the
            ' operator text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & ValueToString()
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Data must not be Nothing here, since Clone is called on it.
            Return New ScopeFrequencyRange(Data.Clone, typOperator)
        End Function
        ''' <summary>
        ''' Same mapping as ScopeFrequencyBand. Other operators give Nothing, meaning no frequency
        ''' limit.
        ''' </summary>
        Public Function ToFrequencies() As Frequencies Implements iScopeFrequency.ToFrequencies
            Select Case typOperator
                Case SQL.Search.SQLCriteria.typCompOperator.equals
                    ' Returns the held instance itself. ScopeList.ToFrequencies passes it straight
                    ' to Intersect.
                    Return Data
                Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                    ' FullRange.Except(Data), intersected in ScopeList.ToFrequencies, removes
                    ' these ranges from the list's overall range.
                    Return Frequencies.FullRange.Except(Data)
                Case Else
                    Return Nothing
            End Select
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Nothing, because ranges are typed as free text.
            Return Nothing
        End Function

        ''' <summary>
        ''' A Frequencies instance passes without its contents being looked at.
        ''' </summary>
        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' A Frequencies instance passes, as it does in the setter.
            If TypeOf obj Is Frequencies Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Same split as the setter, first by ItemSeparator and then by "..", so both
                ' accept and reject the same texts.
                Dim lst1 As List(Of String) = Split(obj.ToString, ItemSeparator).ToList
                For Each s As String In lst1
                    Dim lst2 As List(Of String) = Split(s, TextSeparator).ToList
                    ' Exactly two parts per item, as the setter requires.
                    If lst2.Count = 2 Then
                        Dim f As Single
                        If Single.TryParse(lst2(0), f) Then
                            If Single.TryParse(lst2(1), f) Then
                                'All ok
                                Continue For
                            Else
                                strError = "Invalid maximum value specified"
                            End If
                        Else
                            strError = "Invalid minimum value specified"
                        End If
                    Else
                        strError = "Invalid range specified"
                    End If
                    ' Reached as soon as one item fails. That first bad item decides strError, and
                    ' later items are not looked at.
                    Return False
                Next
                ' Every item parsed. An empty string has one empty item and fails above, so True
                ' always means at least one range was given.
                Return True
            Else
                strError = "Value of incorrect type"
            End If
            ' Non-String values other than Frequencies, and Nothing, reach here after the type
            ' message is set.
            Return False
        End Function
        ''' <summary>
        ''' Prints each range in MHz as "min..max" and joins them with ItemSeparator, the form the
        ''' setter reads. Returns "" when Data is Nothing or holds no ranges.
        ''' </summary>
        Private Function ValueToString() As String
            ' One text entry per range.
            Dim lst As New List(Of String)
            If Data IsNot Nothing Then
                ' Iterates the Frequency entries held in Data.Data.
                For Each f As Frequency In Data.Data
                    ' The & operator turns both numbers into text in the current culture, the same
                    ' culture the setter parses with. f(...) is Frequency's default property, read
                    ' for MHz and written before the separator.
                    lst.Add(f(Frequency.enumType.MHz) & TextSeparator & f.Maximum(Frequency.enumType.MHz))
                Next
            End If
            ' Data is Nothing or holds no ranges.
            If lst.Count = 0 Then
                Return ""
            Else
                ' Joined with ItemSeparator, unlike the ", " of ScopeList.ToString, because the
                ' setter splits on ItemSeparator.
                Return Join(lst.ToArray, ItemSeparator)
            End If
        End Function
    End Class
    ''' <summary>
    ''' Emission-level criterion on the emission (carrier) type.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeEmissionType
        Implements iScope, iScopeEmission
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Emission Type" Implements iScope.Title
        ''' <summary>
        ''' The carrier enum compared with the emission's EmissionType.
        ''' </summary>
        Private Data As FilingData.EmissionData.typCarrier
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the boxed enum.
                Return Data
            End Get
            Set(value As Object)
                ' Enum or its converter text, as listed by AcceptableValues.
                If TypeOf value Is FilingData.EmissionData.typCarrier Then
                    ' Only this exact enum type is taken directly.
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Text is parsed with the enum's converter, matching the AcceptableValues
                    ' entries.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.EmissionData.typCarrier)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.EmissionData.typCarrier Then
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Nothing and other types end here.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        Public Sub New(ByVal obj As FilingData.EmissionData.typCarrier, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            ' The operator is stored without being checked against Operators.
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        ''' <summary>
        ''' obj Nothing or an unhandled operator gives No.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cEmissionData) As enumScopeApplies Implements iScopeEmission.Applies
            ' A Nothing emission ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Yes only when the emission's EmissionType Equals Data.
                        If obj.EmissionType.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' The inverse of equals for the same emission.
                        If obj.EmissionType.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Also reached for any operator outside the two Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Converter text for the member.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' The enum value and the operator go into a new instance.
            Return New ScopeEmissionType(Data, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Members come out sorted by underlying value.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.EmissionData.typCarrier)).GetEnumerator
            While x.MoveNext
                Dim k As FilingData.EmissionData.typCarrier = x.Current
                ' Text form, which the setter reads back.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' The exact enum type passes.
            If TypeOf obj Is FilingData.EmissionData.typCarrier Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Mirrors the setter's converter parse.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.EmissionData.typCarrier)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.EmissionData.typCarrier Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Nothing and other types fail.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function
    End Class
    ''' <summary>
    ''' Emission-level criterion: is MaxPower inside Minimum..Maximum, bounds included.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeEmissionMaxPowerRange
        Implements iScope, iScopeEmission
        ''' <summary>
        ''' equals means MaxPower inside the range, and doesnotequal means outside it.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Emission Max Power Range" Implements iScope.Title
        ''' <summary>
        ''' Inclusive lower bound for MaxPower.
        ''' </summary>
        Private Minimum As Single
        ''' <summary>
        ''' Inclusive upper bound for MaxPower. It is not required to be at least Minimum.
        ''' </summary>
        Private Maximum As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' Example: Minimum -10 and Maximum 5 read "-10..5". The setter splits that back at
                ' "..", and the leading minus parses without trouble.
                Return Minimum.ToString & TextSeparator & Maximum.ToString
            End Get
            Set(value As Object)
                ' Same "min..max" text as the other range criteria. Minimum is stored before
                ' Maximum is parsed.
                Dim lst As List(Of String) = Split(value.ToString, TextSeparator).ToList
                ' Example: "-3.5..-1" splits into "-3.5" and "-1", giving a range from -3.5 to -1.
                If lst.Count = 2 Then
                    Dim f As Single
                    ' Parsed with the current culture, as in the other range criteria.
                    If Single.TryParse(lst(0), f) Then
                        Minimum = f
                        If Single.TryParse(lst(1), f) Then
                            Maximum = f
                        Else
                            Throw New ScopeException("Invalid maximum value specified")
                        End If
                    Else
                        Throw New ScopeException("Invalid minimum value specified")
                    End If
                Else
                    ' Text without exactly one separator lands here.
                    Throw New ScopeException("Invalid range specified")
                End If

            End Set
        End Property
        ''' <summary>
        ''' min and max are stored as given and are not ordered.
        ''' </summary>
        Public Sub New(ByVal min As Single, ByVal max As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Minimum = min
            Maximum = max
        End Sub
        Public Function Applies(obj As Coordination.Data.cEmissionData) As enumScopeApplies Implements iScopeEmission.Applies
            ' A Nothing emission ends in No.
            If obj IsNot Nothing Then
                ' An emission without a max power answers No under both operators, not Unknown.
                If obj.MaxPower.HasValue Then
                    Select Case typOperator
                        Case SQL.Search.SQLCriteria.typCompOperator.equals
                            ' Example: with range -10..5, a MaxPower of 5 gives Yes and 5.1 gives
                            ' No.
                            If obj.MaxPower.Value >= Minimum AndAlso
                                obj.MaxPower.Value <= Maximum Then
                                Return enumScopeApplies.Yes
                            Else
                                Return enumScopeApplies.No
                            End If
                        Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                            ' The inverse of equals: 5.1 answers Yes here and 5 answers No.
                            If obj.MaxPower.Value >= Minimum AndAlso
                                obj.MaxPower.Value <= Maximum Then
                                Return enumScopeApplies.No
                            Else
                                Return enumScopeApplies.Yes
                            End If
                    End Select
                Else
                    Return enumScopeApplies.No
                End If
            End If
            ' Reached for Nothing and for any operator outside the two Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Shows the getter's "min..max" text after the operator.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Both bounds are Singles, so the clone holds its own copies.
            Return New ScopeEmissionMaxPowerRange(Minimum, Maximum, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Nothing, because the value is free "min..max" text.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes, whereas the setter takes any value's ToString.
            If TypeOf obj Is String Then
                ' Same split as the setter, so both judge the same texts alike.
                Dim lst As List(Of String) = Split(obj.ToString, TextSeparator).ToList
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        If Single.TryParse(lst(1), f) Then
                            ' Both parts parsed. Nothing is stored.
                            Return True
                        Else
                            strError = "Invalid maximum value specified"
                        End If
                    Else
                        strError = "Invalid minimum value specified"
                    End If
                Else
                    strError = "Invalid range specified"
                End If
            Else
                ' Nothing and non-String values land here.
                strError = "Value of incorrect type"
            End If
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Emission-level criterion: is MinPower inside Minimum..Maximum, bounds included.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeEmissionMinPowerRange
        Implements iScope, iScopeEmission
        ''' <summary>
        ''' equals means MinPower inside the range, and doesnotequal means outside it.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Emission Min Power Range" Implements iScope.Title
        ''' <summary>
        ''' Inclusive lower bound for MinPower.
        ''' </summary>
        Private Minimum As Single
        ''' <summary>
        ''' Inclusive upper bound for MinPower.
        ''' </summary>
        Private Maximum As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' Example: Minimum 0 and Maximum 0 read "0..0", a one-point range that equals
                ' matches only when MinPower is exactly 0.
                Return Minimum.ToString & TextSeparator & Maximum.ToString
            End Get
            Set(value As Object)
                ' Same "min..max" text. A bad maximum throws after Minimum has already changed.
                Dim lst As List(Of String) = Split(value.ToString, TextSeparator).ToList
                ' Example: "5.." splits into "5" and an empty part, which fails as an invalid
                ' maximum after Minimum has been set to 5.
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        Minimum = f
                        If Single.TryParse(lst(1), f) Then
                            Maximum = f
                        Else
                            Throw New ScopeException("Invalid maximum value specified")
                        End If
                    Else
                        Throw New ScopeException("Invalid minimum value specified")
                    End If
                Else
                    Throw New ScopeException("Invalid range specified")
                End If

            End Set
        End Property
        ''' <summary>
        ''' min and max are stored without being ordered.
        ''' </summary>
        Public Sub New(ByVal min As Single, ByVal max As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Minimum = min
            Maximum = max
        End Sub
        Public Function Applies(obj As Coordination.Data.cEmissionData) As enumScopeApplies Implements iScopeEmission.Applies
            ' A Nothing emission ends in No.
            If obj IsNot Nothing Then
                ' A missing min power gives No under both operators.
                If obj.MinPower.HasValue Then
                    Select Case typOperator
                        Case SQL.Search.SQLCriteria.typCompOperator.equals
                            ' Example: with range 0..0, a MinPower of 0 gives Yes and 0.5 gives
                            ' No.
                            If obj.MinPower.Value >= Minimum AndAlso
                                obj.MinPower.Value <= Maximum Then
                                Return enumScopeApplies.Yes
                            Else
                                Return enumScopeApplies.No
                            End If
                        Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                            ' The inverse of equals for an emission that has a min power.
                            If obj.MinPower.Value >= Minimum AndAlso
                                obj.MinPower.Value <= Maximum Then
                                Return enumScopeApplies.No
                            Else
                                Return enumScopeApplies.Yes
                            End If
                    End Select
                Else
                    Return enumScopeApplies.No
                End If
            End If
            ' Reached for Nothing and for unhandled operators.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' The display shows the getter's "min..max" text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Both bounds are Singles, so the clone has its own values.
            Return New ScopeEmissionMinPowerRange(Minimum, Maximum, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Free "min..max" text, so no list of values is returned.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes.
            If TypeOf obj Is String Then
                ' Same split as the setter.
                Dim lst As List(Of String) = Split(obj.ToString, TextSeparator).ToList
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        If Single.TryParse(lst(1), f) Then
                            Return True
                        Else
                            strError = "Invalid maximum value specified"
                        End If
                    Else
                        strError = "Invalid minimum value specified"
                    End If
                Else
                    strError = "Invalid range specified"
                End If
            Else
                ' Nothing and non-String values.
                strError = "Value of incorrect type"
            End If
            ' Every failure path ends here with strError set.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Emission-level criterion: is MaxPSD inside Minimum..Maximum, bounds included.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeEmissionMaxPSDRange
        Implements iScope, iScopeEmission
        ''' <summary>
        ''' equals means MaxPSD inside the range, and doesnotequal means outside it.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Emission Max PSD Range" Implements iScope.Title
        ''' <summary>
        ''' Inclusive lower bound for MaxPSD.
        ''' </summary>
        Private Minimum As Single
        ''' <summary>
        ''' Inclusive upper bound for MaxPSD.
        ''' </summary>
        Private Maximum As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' Example: Minimum -60 and Maximum -40 read "-60..-40" in the current culture's
                ' number format.
                Return Minimum.ToString & TextSeparator & Maximum.ToString
            End Get
            Set(value As Object)
                ' Same "min..max" text. A bad maximum throws after Minimum has already changed.
                Dim lst As List(Of String) = Split(value.ToString, TextSeparator).ToList
                ' Example: "-60..-40" splits into "-60" and "-40". The minus signs do not clash
                ' with the ".." separator.
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        Minimum = f
                        If Single.TryParse(lst(1), f) Then
                            Maximum = f
                        Else
                            Throw New ScopeException("Invalid maximum value specified")
                        End If
                    Else
                        Throw New ScopeException("Invalid minimum value specified")
                    End If
                Else
                    Throw New ScopeException("Invalid range specified")
                End If

            End Set
        End Property
        ''' <summary>
        ''' min and max are stored as given.
        ''' </summary>
        Public Sub New(ByVal min As Single, ByVal max As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Minimum = min
            Maximum = max
        End Sub
        Public Function Applies(obj As Coordination.Data.cEmissionData) As enumScopeApplies Implements iScopeEmission.Applies
            ' A Nothing emission ends in No.
            If obj IsNot Nothing Then
                ' A missing max PSD gives No under both operators.
                If obj.MaxPSD.HasValue Then
                    Select Case typOperator
                        Case SQL.Search.SQLCriteria.typCompOperator.equals
                            ' Example: with range -60..-40, a MaxPSD of -50 gives Yes and -35
                            ' gives No.
                            If obj.MaxPSD.Value >= Minimum AndAlso
                                obj.MaxPSD.Value <= Maximum Then
                                Return enumScopeApplies.Yes
                            Else
                                Return enumScopeApplies.No
                            End If
                        Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                            ' The inverse of equals: -35 answers Yes here.
                            If obj.MaxPSD.Value >= Minimum AndAlso
                                obj.MaxPSD.Value <= Maximum Then
                                Return enumScopeApplies.No
                            Else
                                Return enumScopeApplies.Yes
                            End If
                    End Select
                Else
                    Return enumScopeApplies.No
                End If
            End If
            ' Reached for Nothing and for unhandled operators.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' The display shows the getter's "min..max" text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Both bounds are Singles, so the copy has its own values.
            Return New ScopeEmissionMaxPSDRange(Minimum, Maximum, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Free "min..max" text.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes.
            If TypeOf obj Is String Then
                ' Same split as the setter.
                Dim lst As List(Of String) = Split(obj.ToString, TextSeparator).ToList
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        If Single.TryParse(lst(1), f) Then
                            Return True
                        Else
                            strError = "Invalid maximum value specified"
                        End If
                    Else
                        strError = "Invalid minimum value specified"
                    End If
                Else
                    strError = "Invalid range specified"
                End If
            Else
                ' Nothing and non-String values.
                strError = "Value of incorrect type"
            End If
            ' Every failure path ends here.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Emission-level criterion: is MinPSD inside Minimum..Maximum, bounds included.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeEmissionMinPSDRange
        Implements iScope, iScopeEmission
        ''' <summary>
        ''' equals means MinPSD inside the range, and doesnotequal means outside it.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Emission Min PSD Range" Implements iScope.Title
        ''' <summary>
        ''' Inclusive lower bound for MinPSD.
        ''' </summary>
        Private Minimum As Single
        ''' <summary>
        ''' Inclusive upper bound for MinPSD.
        ''' </summary>
        Private Maximum As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' The getter joins the two bounds with ".." in the current culture, so a culture
                ' using "," as its decimal mark prints "-10,5..0".
                Return Minimum.ToString & TextSeparator & Maximum.ToString
            End Get
            Set(value As Object)
                ' Same "min..max" text. A bad maximum throws after Minimum has already changed.
                Dim lst As List(Of String) = Split(value.ToString, TextSeparator).ToList
                ' Example: "10..-10" is accepted as it stands, giving a minimum above the maximum.
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        Minimum = f
                        If Single.TryParse(lst(1), f) Then
                            Maximum = f
                        Else
                            Throw New ScopeException("Invalid maximum value specified")
                        End If
                    Else
                        Throw New ScopeException("Invalid minimum value specified")
                    End If
                Else
                    Throw New ScopeException("Invalid range specified")
                End If

            End Set
        End Property
        ''' <summary>
        ''' No ordering check, so New(10, -10) is stored as it is.
        ''' </summary>
        Public Sub New(ByVal min As Single, ByVal max As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Minimum = min
            Maximum = max
        End Sub
        Public Function Applies(obj As Coordination.Data.cEmissionData) As enumScopeApplies Implements iScopeEmission.Applies
            ' A Nothing emission ends in No.
            If obj IsNot Nothing Then
                ' A missing min PSD gives No under both operators.
                If obj.MinPSD.HasValue Then
                    Select Case typOperator
                        Case SQL.Search.SQLCriteria.typCompOperator.equals
                            ' Example: with range 10..-10, no MinPSD can be both at least 10 and
                            ' at most -10, so equals gives No for every emission.
                            If obj.MinPSD.Value >= Minimum AndAlso
                                obj.MinPSD.Value <= Maximum Then
                                Return enumScopeApplies.Yes
                            Else
                                Return enumScopeApplies.No
                            End If
                        Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                            ' With the same reversed range, doesnotequal gives Yes for every
                            ' emission that has a MinPSD.
                            If obj.MinPSD.Value >= Minimum AndAlso
                                obj.MinPSD.Value <= Maximum Then
                                Return enumScopeApplies.No
                            Else
                                Return enumScopeApplies.Yes
                            End If
                    End Select
                Else
                    Return enumScopeApplies.No
                End If
            End If
            ' Reached for Nothing and for unhandled operators.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' The display shows the getter's "min..max" text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Both bounds are Singles, so the clone is separate.
            Return New ScopeEmissionMinPSDRange(Minimum, Maximum, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Free "min..max" text.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes.
            If TypeOf obj Is String Then
                ' Same split as the setter.
                Dim lst As List(Of String) = Split(obj.ToString, TextSeparator).ToList
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        If Single.TryParse(lst(1), f) Then
                            Return True
                        Else
                            strError = "Invalid maximum value specified"
                        End If
                    Else
                        strError = "Invalid minimum value specified"
                    End If
                Else
                    strError = "Invalid range specified"
                End If
            Else
                ' Nothing and non-String values.
                strError = "Value of incorrect type"
            End If
            ' Every failure path ends here.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Emission-level criterion on the designation of emission, using the emission's Name and the
    ''' eight text operators.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeEmissionName
        Implements iScope, iScopeEmission
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Designation of Emission" Implements iScope.Title
        ''' <summary>
        ''' Pattern text or literal text matched against the emission's Name, depending on the
        ''' operator.
        ''' </summary>
        Private Data As String
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returns the stored String.
                Return Data
            End Get
            Set(value As Object)
                ' Any value is stored through ToString, so value must not be Nothing.
                Data = value.ToString
            End Set
        End Property
        ''' <summary>
        ''' Stored as given. A Nothing obj makes ToString throw, because it calls Value.ToString.
        ''' </summary>
        Public Sub New(ByVal obj As String, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        Public Function Applies(obj As Coordination.Data.cEmissionData) As enumScopeApplies Implements iScopeEmission.Applies
            ' A Nothing emission ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.beginswith
                        ' Data becomes part of a Like pattern, so *, ?, # and [ ] in it act as
                        ' wildcards.
                        If obj.Name Like (Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.contains
                        ' Example: Data "AB" gives "*AB*", which matches "XABY" and "AB". An empty
                        ' Data matches every name.
                        If obj.Name Like ("*" & Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith
                        ' The inverse of beginswith.
                        If obj.Name Like (Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotcontain
                        ' The inverse of contains.
                        If obj.Name Like ("*" & Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotendwith
                        ' Example: Data "Z" gives "*Z", so "XYZ" answers No and "ZXY" answers Yes.
                        If obj.Name Like ("*" & Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' = here, so pattern characters in Data are literal.
                        If obj.Name = Data Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' A Nothing Name equals an empty Data, as = treats Nothing as empty.
                        If obj.Name = Data Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.endswith
                        ' Same "*" & Data pattern as doesnotendwith, with the answers reversed.
                        If obj.Name Like ("*" & Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                End Select
            End If
            ' Reached for Nothing and for operators outside the eight Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Shows the raw Data after the operator text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Setting Value replaces Data, so the clone and this instance stay apart.
            Return New ScopeEmissionName(Data, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' All eight text operators that Applies handles.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.beginswith, SQL.Search.SQLCriteria.typCompOperator.contains, SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith,
                                                                        SQL.Search.SQLCriteria.typCompOperator.doesnotcontain, SQL.Search.SQLCriteria.typCompOperator.doesnotendwith, SQL.Search.SQLCriteria.typCompOperator.doesnotequal,
                                                                        SQL.Search.SQLCriteria.typCompOperator.endswith, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Nothing, because any text may be entered.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes, though the setter takes any value's ToString.
            If TypeOf obj Is String Then
                Return True
            Else
                ' Nothing and non-String values fail.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Emission-level criterion: is NecessaryBandwidth inside Minimum..Maximum, bounds included.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeEmissionNecessaryBWRange
        Implements iScope, iScopeEmission
        ''' <summary>
        ''' equals means NecessaryBandwidth inside the range, and doesnotequal means outside it.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Emission Necessary BW Range" Implements iScope.Title
        ''' <summary>
        ''' Inclusive lower bound for NecessaryBandwidth.
        ''' </summary>
        Private Minimum As Single
        ''' <summary>
        ''' Inclusive upper bound for NecessaryBandwidth.
        ''' </summary>
        Private Maximum As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' Example: Minimum 0.5 and Maximum 36 read "0.5..36" where "." is the decimal
                ' mark.
                Return Minimum.ToString & TextSeparator & Maximum.ToString
            End Get
            Set(value As Object)
                ' Same "min..max" text. A bad maximum throws after Minimum has already changed.
                Dim lst As List(Of String) = Split(value.ToString, TextSeparator).ToList
                ' Example: "0.5..36" splits into "0.5" and "36". "0.5.36" has no ".." and lands on
                ' "Invalid range specified".
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        Minimum = f
                        If Single.TryParse(lst(1), f) Then
                            Maximum = f
                        Else
                            Throw New ScopeException("Invalid maximum value specified")
                        End If
                    Else
                        Throw New ScopeException("Invalid minimum value specified")
                    End If
                Else
                    Throw New ScopeException("Invalid range specified")
                End If

            End Set
        End Property
        ''' <summary>
        ''' min and max are stored without being ordered.
        ''' </summary>
        Public Sub New(ByVal min As Single, ByVal max As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Minimum = min
            Maximum = max
        End Sub
        Public Function Applies(obj As Coordination.Data.cEmissionData) As enumScopeApplies Implements iScopeEmission.Applies
            ' A Nothing emission ends in No.
            If obj IsNot Nothing Then
                ' A missing necessary bandwidth gives No under both operators.
                If obj.NecessaryBandwidth.HasValue Then
                    Select Case typOperator
                        Case SQL.Search.SQLCriteria.typCompOperator.equals
                            ' Example: with range 0.5..36, a bandwidth of 36 gives Yes and 36.5
                            ' gives No.
                            If obj.NecessaryBandwidth.Value >= Minimum AndAlso
                                obj.NecessaryBandwidth.Value <= Maximum Then
                                Return enumScopeApplies.Yes
                            Else
                                Return enumScopeApplies.No
                            End If
                        Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                            ' The inverse of equals: 36.5 answers Yes here.
                            If obj.NecessaryBandwidth.Value >= Minimum AndAlso
                                obj.NecessaryBandwidth.Value <= Maximum Then
                                Return enumScopeApplies.No
                            Else
                                Return enumScopeApplies.Yes
                            End If
                    End Select
                Else
                    Return enumScopeApplies.No
                End If
            End If
            ' Reached for Nothing and for unhandled operators.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' The display shows the getter's "min..max" text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Both bounds are Singles, so the copy is separate.
            Return New ScopeEmissionNecessaryBWRange(Minimum, Maximum, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Free "min..max" text.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes.
            If TypeOf obj Is String Then
                ' Same split as the setter.
                Dim lst As List(Of String) = Split(obj.ToString, TextSeparator).ToList
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        If Single.TryParse(lst(1), f) Then
                            Return True
                        Else
                            strError = "Invalid maximum value specified"
                        End If
                    Else
                        strError = "Invalid minimum value specified"
                    End If
                Else
                    strError = "Invalid range specified"
                End If
            Else
                ' Nothing and non-String values.
                strError = "Value of incorrect type"
            End If
            ' Every failure path ends here.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Associated earth station criterion on the station type enum.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeAssociatedEarthStationType
        Implements iScope, iScopeAssociatedEarthStation
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Associated Earth Station Type" Implements iScope.Title
        ''' <summary>
        ''' The station type enum compared with the station's Type.
        ''' </summary>
        Private Data As FilingData.AssociatedEarthStationData.typAssociatedEarthStation
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returned as the boxed enum.
                Return Data
            End Get
            Set(value As Object)
                ' Enum or its converter text, as listed by AcceptableValues.
                If TypeOf value Is FilingData.AssociatedEarthStationData.typAssociatedEarthStation Then
                    ' Only this exact enum type is taken directly.
                    Data = value
                ElseIf TypeOf value Is String Then
                    ' Text is parsed with the enum's converter, the form that AcceptableValues
                    ' lists.
                    Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.AssociatedEarthStationData.typAssociatedEarthStation)).ConvertFromString(value.ToString)
                    If TypeOf converted Is FilingData.AssociatedEarthStationData.typAssociatedEarthStation Then
                        Data = converted
                    Else
                        Throw New ScopeException("Invalid type")
                    End If
                Else
                    ' Nothing and other types end here.
                    Throw New ScopeException("Invalid type")
                End If
            End Set
        End Property
        Public Sub New(ByVal obj As FilingData.AssociatedEarthStationData.typAssociatedEarthStation, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            ' The operator is stored without being checked against Operators.
            Me.typOperator = _typOperator
            Data = obj
        End Sub
        ''' <summary>
        ''' obj Nothing or an unhandled operator gives No.
        ''' </summary>
        Public Function Applies(obj As Coordination.Data.cAssociatedEarthStationData) As enumScopeApplies Implements iScopeAssociatedEarthStation.Applies
            ' A Nothing station ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' Yes only when the station's Type Equals Data.
                        If obj.Type.Equals(Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' The inverse of equals for the same station.
                        If obj.Type.Equals(Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                End Select
            End If
            ' Also reached for operators outside the two Cases.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' Converter text for the member.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & TypeDescriptor.GetConverter(Data).ConvertToString(Data)
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' The enum value and the operator go into a new instance.
            Return New ScopeAssociatedEarthStationType(Data, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            Dim ret As New List(Of Object)
            ' Members come out sorted by underlying value.
            Dim x As IEnumerator = System.Enum.GetValues(GetType(FilingData.AssociatedEarthStationData.typAssociatedEarthStation)).GetEnumerator
            While x.MoveNext
                Dim k As FilingData.AssociatedEarthStationData.typAssociatedEarthStation = x.Current
                ' Text form, which the setter reads back.
                ret.Add(TypeDescriptor.GetConverter(k).ConvertToString(k))
            End While
            Return ret
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' The exact enum type passes.
            If TypeOf obj Is FilingData.AssociatedEarthStationData.typAssociatedEarthStation Then
                Return True
            ElseIf TypeOf obj Is String Then
                ' Mirrors the setter's converter parse.
                Dim converted As Object = TypeDescriptor.GetConverter(GetType(FilingData.AssociatedEarthStationData.typAssociatedEarthStation)).ConvertFromString(obj.ToString)
                If TypeOf converted Is FilingData.AssociatedEarthStationData.typAssociatedEarthStation Then
                    Return True
                Else
                    strError = "Value of incorrect type"
                    Return False
                End If
            Else
                ' Nothing and other types fail.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class
    ''' <summary>
    ''' Associated earth station criterion: is the GainMax of CoAntenna inside Minimum..Maximum,
    ''' bounds included.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeAssociatedEarthStationGainRange
        Implements iScope, iScopeAssociatedEarthStation
        ''' <summary>
        ''' equals means the antenna's GainMax is inside the range, and doesnotequal means outside
        ''' it.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Associated Earth Station Gain Range" Implements iScope.Title
        ''' <summary>
        ''' Inclusive lower bound for GainMax.
        ''' </summary>
        Private Minimum As Single
        ''' <summary>
        ''' Inclusive upper bound for GainMax.
        ''' </summary>
        Private Maximum As Single
        Public Property Value As Object Implements iScope.Value
            Get
                ' Example: Minimum 40 and Maximum 60 read "40..60".
                Return Minimum.ToString & TextSeparator & Maximum.ToString
            End Get
            Set(value As Object)
                ' Same "min..max" text. A bad maximum throws after Minimum has already changed.
                Dim lst As List(Of String) = Split(value.ToString, TextSeparator).ToList
                ' Example: "40..60" splits into "40" and "60", while "40-60" has one part and is
                ' rejected.
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        Minimum = f
                        If Single.TryParse(lst(1), f) Then
                            Maximum = f
                        Else
                            Throw New ScopeException("Invalid maximum value specified")
                        End If
                    Else
                        Throw New ScopeException("Invalid minimum value specified")
                    End If
                Else
                    Throw New ScopeException("Invalid range specified")
                End If

            End Set
        End Property
        ''' <summary>
        ''' min and max are stored as given.
        ''' </summary>
        Public Sub New(ByVal min As Single, ByVal max As Single, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Minimum = min
            Maximum = max
        End Sub
        Public Function Applies(obj As Coordination.Data.cAssociatedEarthStationData) As enumScopeApplies Implements iScopeAssociatedEarthStation.Applies
            ' A Nothing station ends in No.
            If obj IsNot Nothing Then
                ' CoAntenna must not be Nothing, since GainMax is read from it. The value is read
                ' once into g and reused below.
                Dim g As Single? = obj.CoAntenna.GainMax
                ' A station whose antenna has no maximum gain answers No under both operators.
                If g.HasValue Then
                    Select Case typOperator
                        Case SQL.Search.SQLCriteria.typCompOperator.equals
                            ' Example: with range 40..60, a GainMax of 60 gives Yes and 61 gives
                            ' No.
                            If g.Value >= Minimum AndAlso
                                g.Value <= Maximum Then
                                Return enumScopeApplies.Yes
                            Else
                                Return enumScopeApplies.No
                            End If
                        Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                            ' The inverse of equals: 61 answers Yes here.
                            If g.Value >= Minimum AndAlso
                                g.Value <= Maximum Then
                                Return enumScopeApplies.No
                            Else
                                Return enumScopeApplies.Yes
                            End If
                    End Select
                Else
                    Return enumScopeApplies.No
                End If
            End If
            ' Reached for Nothing and for unhandled operators.
            Return enumScopeApplies.No
        End Function
        Public Overrides Function ToString() As String
            ' The display shows the getter's "min..max" text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function
        Public Function Clone() As iScope Implements iScope.Clone
            ' Both bounds are Singles, so the clone is separate.
            Return New ScopeAssociatedEarthStationGainRange(Minimum, Maximum, typOperator)
        End Function


        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' A new list per call.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.doesnotequal, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Free "min..max" text.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes.
            If TypeOf obj Is String Then
                ' Same split as the setter.
                Dim lst As List(Of String) = Split(obj.ToString, TextSeparator).ToList
                If lst.Count = 2 Then
                    Dim f As Single
                    If Single.TryParse(lst(0), f) Then
                        If Single.TryParse(lst(1), f) Then
                            Return True
                        Else
                            strError = "Invalid maximum value specified"
                        End If
                    Else
                        strError = "Invalid minimum value specified"
                    End If
                Else
                    strError = "Invalid range specified"
                End If
            Else
                ' Nothing and non-String values.
                strError = "Value of incorrect type"
            End If
            ' Every failure path ends here.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Associated earth station criterion on the station name, with the eight text operators.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeAssociatedEarthStationName
        Implements iScope, iScopeAssociatedEarthStation
        ''' <summary>
        ''' Defaults to equals. The constructor sets it again from its optional argument.
        ''' </summary>
        Public Property typOperator As SQL.Search.SQLCriteria.typCompOperator = SQL.Search.SQLCriteria.typCompOperator.equals Implements iScope.typOperator
        Public Property Title As String = "Associated Earth Station Name" Implements iScope.Title
        ''' <summary>
        ''' Pattern text or literal text matched against the station's Name, depending on the
        ''' operator.
        ''' </summary>
        Private Data As String
        Public Property Value As Object Implements iScope.Value
            Get
                ' Returns the stored String.
                Return Data
            End Get
            Set(value As Object)
                ' Any value is stored through ToString, so value must not be Nothing.
                Data = value.ToString
            End Set
        End Property
        ''' <summary>
        ''' Stored as given. A Nothing obj makes ToString throw, because it calls Value.ToString.
        ''' </summary>
        Public Sub New(ByVal obj As String, Optional ByVal _typOperator As SQL.Search.SQLCriteria.typCompOperator = ZendaDor.SQL.Search.SQLCriteria.typCompOperator.equals)
            Me.typOperator = _typOperator
            Data = obj
        End Sub

        Public Function Applies(obj As Coordination.Data.cAssociatedEarthStationData) As enumScopeApplies Implements iScopeAssociatedEarthStation.Applies
            ' A Nothing station ends in No.
            If obj IsNot Nothing Then
                Select Case typOperator
                    Case SQL.Search.SQLCriteria.typCompOperator.beginswith
                        ' Data becomes part of a Like pattern, so *, ?, # and [ ] in it act as
                        ' wildcards.
                        If obj.Name Like (Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.contains
                        ' Example: Data "GW" gives "*GW*", which matches "EU-GW-2" and "GW". An
                        ' empty Data matches every name.
                        If obj.Name Like ("*" & Data & "*") Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith
                        ' The inverse of beginswith.
                        If obj.Name Like (Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotcontain
                        ' The inverse of contains.
                        If obj.Name Like ("*" & Data & "*") Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotendwith
                        ' Example: Data "-2" gives "*-2", so "GW-2" answers No and "GW-3" answers
                        ' Yes.
                        If obj.Name Like ("*" & Data) Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.doesnotequal
                        ' = here, so pattern characters in Data are literal.
                        If obj.Name = Data Then
                            Return enumScopeApplies.No
                        Else
                            Return enumScopeApplies.Yes
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.equals
                        ' A Nothing Name equals an empty Data, as = treats Nothing as empty.
                        If obj.Name = Data Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                    Case SQL.Search.SQLCriteria.typCompOperator.endswith
                        ' Same "*" & Data pattern as doesnotendwith, with the answers reversed.
                        If obj.Name Like ("*" & Data) Then
                            Return enumScopeApplies.Yes
                        Else
                            Return enumScopeApplies.No
                        End If
                End Select
            End If
            ' Reached for Nothing and for operators outside the eight Cases.
            Return enumScopeApplies.No
        End Function

        Public Overrides Function ToString() As String
            ' Shows the raw Data after the operator text.
            Return Title & " " & SQL.Search.SQLCriteria.OperatorToString(typOperator) & " " & Value.ToString
        End Function

        Public Function Clone() As iScope Implements iScope.Clone
            ' Setting Value replaces Data, so the clone and this instance stay apart.
            Return New ScopeAssociatedEarthStationName(Data, typOperator)
        End Function

        Public Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator) Implements iScope.Operators
            ' All eight text operators that Applies handles.
            Return New List(Of SQL.Search.SQLCriteria.typCompOperator)({SQL.Search.SQLCriteria.typCompOperator.beginswith, SQL.Search.SQLCriteria.typCompOperator.contains, SQL.Search.SQLCriteria.typCompOperator.doesnotbeginwith,
                                                                        SQL.Search.SQLCriteria.typCompOperator.doesnotcontain, SQL.Search.SQLCriteria.typCompOperator.doesnotendwith, SQL.Search.SQLCriteria.typCompOperator.doesnotequal,
                                                                        SQL.Search.SQLCriteria.typCompOperator.endswith, SQL.Search.SQLCriteria.typCompOperator.equals})
        End Function
        Public Function AcceptableValues() As List(Of Object) Implements iScope.AcceptableValues
            ' Nothing, because any text may be entered.
            Return Nothing
        End Function

        Public Function ValidateValue(obj As Object, ByRef strError As String) As Boolean Implements iScope.ValidateValue
            ' Only a String passes.
            If TypeOf obj Is String Then
                Return True
            Else
                ' Nothing and non-String values fail.
                strError = "Value of incorrect type"
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' Common contract of every criterion. A class must also implement exactly one level interface
    ''' below for ScopeList.Applies to judge it.
    ''' </summary>
    Public Interface iScope
        ''' <summary>
        ''' The operator that each Applies branches on. The classes here set a default in their
        ''' initializers and again in their constructors.
        ''' </summary>
        Property typOperator As SQL.Search.SQLCriteria.typCompOperator
        ''' <summary>
        ''' The classes here return a new instance of their own class. ScopeList's copy constructor
        ''' relies on this for its deep copy.
        ''' </summary>
        Function Clone() As iScope
        ''' <summary>
        ''' The operators a criterion offers. Each class here builds a new list per call.
        ''' </summary>
        Function Operators() As List(Of SQL.Search.SQLCriteria.typCompOperator)
        ''' <summary>
        ''' The enum criteria return converter texts, ScopeFrequencyBand returns Band objects, and
        ''' the text and range criteria return Nothing.
        ''' </summary>
        Function AcceptableValues() As List(Of Object) 'if nothing is returned then the value could be any
        ''' <summary>
        ''' Shown at the start of each ToString.
        ''' </summary>
        Property Title As String
        ''' <summary>
        ''' Each class decides which types it takes. Enum criteria take the enum or its text, range
        ''' criteria "min..max" text, and name criteria anything via ToString.
        ''' </summary>
        Property Value As Object
        ''' <summary>
        ''' Checks a candidate for Value without storing it. strError is set only when returning
        ''' False.
        ''' </summary>
        Function ValidateValue(ByVal obj As Object, ByRef strError As String) As Boolean
    End Interface
    ''' <summary>
    ''' The level interfaces tell ScopeList.Applies which data object an item is tested against.
    ''' </summary>
    Public Interface iScopeNotice
        ''' <summary>
        ''' ScopeList.Applies calls it only with a non-Nothing notice.
        ''' </summary>
        Function Applies(ByVal obj As Coordination.Data.cNoticeData) As enumScopeApplies
    End Interface
    Public Interface iScopeBeam
        ''' <summary>
        ''' ScopeList.Applies calls it only with a non-Nothing beam.
        ''' </summary>
        Function Applies(ByVal obj As Coordination.Data.cBeamData) As enumScopeApplies
    End Interface
    Public Interface iScopeGroup
        ''' <summary>
        ''' Called with the tested group, or with the parent group of a tested emission or earth
        ''' station.
        ''' </summary>
        Function Applies(ByVal obj As Coordination.Data.cGroupData) As enumScopeApplies
    End Interface
    Public Interface iScopeEmission
        ''' <summary>
        ''' Called with the tested emission or, when only its group is known, once per emission of
        ''' that group until one answers Yes.
        ''' </summary>
        Function Applies(ByVal obj As Coordination.Data.cEmissionData) As enumScopeApplies
    End Interface
    ''' <summary>
    ''' ToFrequencies returning Nothing means the item sets no frequency limit.
    ''' </summary>
    Public Interface iScopeFrequency
        ''' <summary>
        ''' ScopeList.Applies calls it with the group's Freq.
        ''' </summary>
        Function Applies(ByVal obj As Frequencies) As enumScopeApplies
        ''' <summary>
        ''' ScopeList.ToFrequencies combines the results through Intersect, in list order.
        ''' </summary>
        Function ToFrequencies() As Frequencies
    End Interface
    Public Interface iScopeAssociatedEarthStation
        ''' <summary>
        ''' Called with the tested station or, when only its group is known, once per station of
        ''' that group until one answers Yes.
        ''' </summary>
        Function Applies(ByVal obj As Coordination.Data.cAssociatedEarthStationData) As enumScopeApplies
    End Interface

    ''' <summary>
    ''' Unknown is listed first, so it is the zero value and the default of an unset variable.
    ''' </summary>
    Public Enum enumScopeApplies
        ''' <summary>
        ''' In ScopeList.Applies, any No outranks Unknown, and Unknown outranks Yes.
        ''' </summary>
        Unknown
        Yes
        No
    End Enum
    ''' <summary>
    ''' Raised by the Value setters when a value cannot be read.
    ''' </summary>
    <System.Serializable()>
    Public Class ScopeException
        Inherits System.Exception
        ''' <summary>
        ''' The setters raise it with short messages such as "Invalid type" or "Invalid range
        ''' specified".
        ''' </summary>
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Keeps a causing exception as InnerException.
        ''' </summary>
        Public Sub New(ByVal message As String, inner As System.Exception)
            MyBase.New(message, inner)
        End Sub
        ''' <summary>
        ''' Lets the exception be rebuilt on deserialization, which a Serializable exception type
        ''' needs.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class


End Class
