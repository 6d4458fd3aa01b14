' Defines the key, view and field-descriptor types used to pick, group and sort coordination data.
' A cDataFieldItem names a table and a field; Value or ValueList resolves it against whichever
' notice, beam, group, earth station, emission, frequency or custom object is passed in. ItemKey
' holds a row of such values and orders rows element by element, and SummaryKey pairs two ItemKeys
' and compares them in turn. cView keeps two field lists under a GUID key that serves as its
' identity. The shared *Fields functions build the field choices for each data type.
Namespace Coordination
    Partial Public Class Data

        ''' <summary>
        ''' A list of values that acts as one composite key. Its elements are expected to implement
        ''' IComparable, because CompareTo and ToString both depend on it.
        ''' </summary>
        <Serializable()> Public Class ItemKey
            Inherits List(Of Object)
            Implements IComparable(Of ItemKey), IEquatable(Of ItemKey)

            Private Const DELIMITER As String = " / "

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Orders keys lexicographically: the first unequal position decides. Nothing sorts
            ''' before any value, and when one key is a prefix of the other, the shorter one comes
            ''' first. For example, [1, "A"] &lt; [1, "B"] and [1] &lt; [1, "A"].
            ''' </summary>
            Public Overloads Function CompareTo(ByVal other As ItemKey) As Integer Implements IComparable(Of ItemKey).CompareTo

                ' A key compares as smaller than Nothing.
                If other Is Nothing Then Return -1

                ' The loop only covers the shared length; if either key is empty, the bound is -1
                ' and the loop does not run.
                For i = 0 To Math.Min(MyBase.Count - 1, other.Count() - 1)

                    If Me.Item(i) Is Nothing AndAlso other.Item(i) Is Nothing Then Continue For
                    If Me.Item(i) Is Nothing Then Return -1
                    If other.Item(i) Is Nothing Then Return 1

                    If TypeOf Me.Item(i) Is IComparable Then
                        ' The element's own CompareTo decides. Built-in types such as Integer
                        ' throw when given a value of another type, so every key should hold the
                        ' same type at the same position.
                        Dim result As Integer = CType(Me.Item(i), IComparable).CompareTo(other.Item(i))
                        If result <> 0 Then Return result
                    Else
                        Throw New Exception("Data neeeds to implement IComparable")
                    End If
                Next
                ' All shared positions were equal, so the longer key sorts after the shorter one.
                If MyBase.Count > other.Count Then Return 1
                If MyBase.Count < other.Count Then Return -1


                Return 0
            End Function
            ''' <summary>
            ''' Joins the display text of each element with " / ", e.g. [5, Nothing] gives "5 /
            ''' (none)".
            ''' </summary>
            Public Overrides Function ToString() As String

                Dim out As New List(Of String)
                ' Each element is cast to IComparable during enumeration, so an element that does
                ' not implement it throws here.
                For Each itm As IComparable In Me
                    If itm Is Nothing Then
                        out.Add("(none)")
                    ElseIf TypeOf itm Is Date Then
                        ' Dates use the short date pattern of the current culture rather than the
                        ' converter's output.
                        out.Add(CDate(itm).ToString("d"))
                    Else
                        ' Uses the type's TypeConverter, so enums and other types that have
                        ' converters show their converted text instead of a raw value.
                        Dim converter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(itm)
                        out.Add(converter.ConvertToString(itm))
                    End If
                Next
                Return Strings.Join(out.ToArray(), DELIMITER)
            End Function

            ''' <summary>
            ''' Equal when both keys have the same length and Object.Equals holds at every position;
            ''' Object.Equals treats two Nothing elements as equal.
            ''' </summary>
            Public Overloads Function Equals(ByVal other As ItemKey) As Boolean Implements IEquatable(Of ItemKey).Equals

                If other Is Nothing Then Return False
                If MyBase.Count = other.Count() Then
                    For i = 0 To Me.Count - 1
                        If Not Object.Equals(Me.Item(i), other.Item(i)) Then Return False
                    Next
                Else
                    Return False
                End If
                Return True
            End Function
            ''' <summary>
            ''' Comparer for using ItemKey in dictionaries and hash sets, since it supplies a hash
            ''' that agrees with element-wise equality.
            ''' </summary>
            Public Class EqualityComparer
                Implements IEqualityComparer(Of ItemKey)

                Public Overloads Function Equals(ByVal x As ItemKey, ByVal y As ItemKey) As Boolean _
                    Implements IEqualityComparer(Of ItemKey).Equals
                    ' Unlike ItemKey.Equals, two Nothing keys count as unequal here.
                    If x Is Nothing OrElse y Is Nothing OrElse x.Count <> y.Count Then Return False
                    For i = 0 To x.Count - 1
                        If x.Item(i) Is Nothing And y.Item(i) Is Nothing Then
                            'Continue the for loop, they are equal so far
                        ElseIf x.Item(i) IsNot Nothing AndAlso y.Item(i) IsNot Nothing Then
                            ' Uses the first element's Equals, so elements of different types are
                            ' unequal even if they look alike.
                            If Not x.Item(i).Equals(y.Item(i)) Then Return False
                        Else
                            Return False
                        End If
                    Next
                    Return True
                End Function

                ''' <summary>
                ''' XORs the element hashes onto a start value of 1, and a Nothing element adds 0.
                ''' The result does not depend on order: for Integers, [3, 5] gives 1 Xor 3 = 2,
                ''' then 2 Xor 5 = 7, and [5, 3] also gives 7. Equality still separates such keys. A
                ''' Nothing key throws.
                ''' </summary>
                Public Overloads Function GetHashCode(ByVal obj As ItemKey) As Integer Implements IEqualityComparer(Of ItemKey).GetHashCode

                    Dim output As Integer = 1

                    For i = 0 To obj.Count - 1
                        Dim part As Integer = 0
                        If obj.Item(i) IsNot Nothing Then part = obj.Item(i).GetHashCode
                        output = output Xor part
                    Next

                    Return output
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Pairs two ItemKeys, lstV and lstI, into one sortable and hashable key.
        ''' </summary>
        <Serializable()> Public Class SummaryKey
            Implements IComparable(Of SummaryKey)
            Public lstV As New ItemKey
            Public lstI As New ItemKey

            ''' <summary>
            ''' Stores the given lists by reference in place of the ones created by the field
            ''' initialisers, so later changes to those lists also change this key.
            ''' </summary>
            Public Sub New(ByVal _lstV As ItemKey, ByVal _lstI As ItemKey)

                lstV = _lstV
                lstI = _lstI
            End Sub
            ''' <summary>
            ''' Orders by lstV first and uses lstI only when lstV is equal; because
            ''' ItemKey.CompareTo handles a Nothing argument, the other key's lists may be Nothing,
            ''' but this key's lists may not.
            ''' </summary>
            Public Overloads Function CompareTo(ByVal other As SummaryKey) As Integer Implements IComparable(Of SummaryKey).CompareTo

                If other Is Nothing Then Return -1

                Dim resultV As Integer = lstV.CompareTo(other.lstV)
                If resultV = 0 Then
                    resultV = lstI.CompareTo(other.lstI)
                End If

                Return resultV
            End Function
            <Serializable()> Public Class EqualityComparer
                Implements IEqualityComparer(Of SummaryKey)

                Public Overloads Function Equals(ByVal x As SummaryKey, ByVal y As SummaryKey) As Boolean _
                    Implements IEqualityComparer(Of SummaryKey).Equals
                    ' Only y is checked for Nothing; x and its two lists must be non-Nothing, or
                    ' the count comparison throws.
                    If y Is Nothing OrElse y.lstV Is Nothing OrElse y.lstI Is Nothing Then Return False
                    ' Equal lengths are checked first, so the loops below can index both keys'
                    ' lists safely.
                    If x.lstV.Count <> y.lstV.Count OrElse x.lstI.Count <> y.lstI.Count Then Return False
                    For i = 0 To x.lstV.Count - 1
                        If x.lstV.Item(i) Is Nothing And y.lstV.Item(i) Is Nothing Then
                            'Continue the for loop, they are equal so far
                        ElseIf x.lstV.Item(i) IsNot Nothing AndAlso y.lstV.Item(i) IsNot Nothing Then
                            If Not x.lstV.Item(i).Equals(y.lstV.Item(i)) Then Return False
                        Else
                            Return False
                        End If
                    Next
                    For i = 0 To x.lstI.Count - 1
                        If x.lstI.Item(i) Is Nothing And y.lstI.Item(i) Is Nothing Then
                            'Continue the for loop, they are equal so far
                        ElseIf x.lstI.Item(i) IsNot Nothing AndAlso y.lstI.Item(i) IsNot Nothing Then
                            If Not x.lstI.Item(i).Equals(y.lstI.Item(i)) Then Return False
                        Else
                            Return False
                        End If
                    Next
                    Return True
                End Function

                ''' <summary>
                ''' XORs every element hash from both lists onto 1, so a value that moves from lstV
                ''' to lstI keeps the same hash; Equals still tells such keys apart. Both lists must
                ''' be non-Nothing.
                ''' </summary>
                Public Overloads Function GetHashCode(ByVal obj As SummaryKey) As Integer Implements IEqualityComparer(Of SummaryKey).GetHashCode
                    Dim output As Integer = 1

                    For i = 0 To obj.lstV.Count - 1
                        Dim part As Integer = 0
                        If obj.lstV(i) IsNot Nothing Then part = obj.lstV(i).GetHashCode
                        output = output Xor part
                    Next

                    For i = 0 To obj.lstI.Count - 1
                        Dim part As Integer = 0
                        If obj.lstI(i) IsNot Nothing Then part = obj.lstI(i).GetHashCode
                        output = output Xor part
                    Next

                    Return output
                End Function
            End Class
        End Class

        ''' <summary>
        ''' A named pair of field lists, vItems and iItems, whose identity is the GUID string in Key
        ''' rather than its contents.
        ''' </summary>
        <Serializable()> Public Class cView
            Implements IEquatable(Of cView)

            Public Name As String = "New View"
            Public Key As String
            Public vItems As New List(Of cDataFieldItem)
            Public iItems As New List(Of cDataFieldItem)

            Public Sub New()
                GenerateNewKey()
            End Sub
            ''' <summary>
            ''' Keeps references to the passed lists rather than copies, then gives the view a fresh
            ''' GUID key.
            ''' </summary>
            Public Sub New(ByVal _vItems As List(Of cDataFieldItem), ByVal _iItems As List(Of cDataFieldItem))
                vItems = _vItems
                iItems = _iItems
                GenerateNewKey()
            End Sub
            ''' <summary>
            ''' Replaces the identity; after this the view no longer equals any earlier clone of
            ''' itself.
            ''' </summary>
            Public Sub GenerateNewKey()
                Key = System.Guid.NewGuid.ToString
            End Sub
            ''' <summary>
            ''' Copies each field item through its own Clone. The new view first gets a fresh GUID
            ''' from its constructor, and this is then overwritten with the original Key, so the
            ''' copy still equals the original.
            ''' </summary>
            Public Function Clone() As cView

                Dim out As New cView
                out.Name = Name
                For Each itm As cDataFieldItem In vItems
                    out.vItems.Add(itm.Clone)
                Next
                For Each itm As cDataFieldItem In iItems
                    out.iItems.Add(itm.Clone)
                Next
                out.Key = Key

                Return out
            End Function
            ''' <summary>
            ''' Reports whether the field selection differs. Items are compared position by position
            ''' with cDataFieldItem.Equals, which looks only at Table and Field, so a change of
            ''' order counts as a change but a renamed item does not.
            ''' </summary>
            Public Function DataChanged(ByVal other As cView) As Boolean

                ' A missing view or missing lists always count as changed.
                If other Is Nothing OrElse other.vItems Is Nothing OrElse other.iItems Is Nothing Then Return True

                If vItems.Count <> other.vItems.Count OrElse iItems.Count <> other.iItems.Count Then
                    Return True

                Else
                    For i = 0 To vItems.Count - 1
                        If Not vItems(i).Equals(other.vItems(i)) Then Return True
                    Next
                    For i = 0 To iItems.Count - 1
                        If Not iItems(i).Equals(other.iItems(i)) Then Return True
                    Next

                End If

                Return False
            End Function

            Public Overrides Function ToString() As String
                Return Name
            End Function
            ''' <summary>
            ''' Any other object type falls back to the base Object.Equals.
            ''' </summary>
            Public Overrides Function Equals(obj As Object) As Boolean
                If obj IsNot Nothing AndAlso TypeOf (obj) Is cView Then
                    Return Equals(CType(obj, cView))
                Else
                    Return MyBase.Equals(obj)
                End If
            End Function
            ''' <summary>
            ''' Identity is the Key alone; if either Key is Nothing the result is False, even when a
            ''' view is compared with itself.
            ''' </summary>
            Public Overloads Function Equals(other As cView) As Boolean Implements IEquatable(Of cView).Equals
                If Key IsNot Nothing AndAlso other IsNot Nothing AndAlso other.Key IsNot Nothing Then
                    Return Key.Equals(other.Key)
                Else
                    Return False
                End If
            End Function

        End Class
        ''' <summary>
        ''' A named folder; Clone copies only the name.
        ''' </summary>
        <Serializable()> Public Class cFolderItem
            Public Name As String = "New Folder"

            Public Sub New()
            End Sub
            Public Sub New(ByVal strName As String)
                Name = strName
            End Sub
            Public Function Clone() As cFolderItem

                Dim out As New cFolderItem
                out.Name = Name
                Return out
            End Function
            Public Overrides Function ToString() As String
                Return Name
            End Function
        End Class
        <Serializable()> Partial Public Class cDataFieldItem
            Implements IEquatable(Of cDataFieldItem)

            Public Name As String = "New Search"
            Public Table As String
            Public isList As Boolean = False

            Public Sub New()
            End Sub
            ''' <summary>
            ''' The Table string chosen here must be one that Value or ValueList recognises, or
            ''' reading the field later throws.
            ''' </summary>
            Public Sub New(ByVal strName As String, strTable As String, ByVal strField As String, ByVal typ As typSearchItem, Optional ByVal _isList As Boolean = False)

                Name = strName
                Table = strTable
                Field = strField
                Type = typ
                isList = _isList
            End Sub

            ''' <summary>
            ''' Copies all five descriptive values into a new instance.
            ''' </summary>
            Public Function Clone() As cDataFieldItem
                Return New cDataFieldItem With {.Name = Name,
                                                .Table = Table,
                                                .Field = Field,
                                                .Type = Type,
                                                .isList = isList}
            End Function
            Public Overrides Function ToString() As String
                Return Name
            End Function

            ''' <summary>
            ''' Sends the lookup to the matching Lookup function by Table code and hands it only the
            ''' object that belongs to that table.
            ''' </summary>
            Public Function Value(ByVal notice As cNoticeData,
                                  ByVal beam As cBeamData,
                                  ByVal group As cGroupData,
                                  ByVal es As cAssociatedEarthStationData,
                                  ByVal emiss As cEmissionData,
                                  ByVal freq As Frequency,
                                  Optional ByVal custom As Object = Nothing) As IComparable

                ' "FREQ" is not a case here, so frequency fields must be read through ValueList.
                Select Case Table
                    Case "NOTICE"
                        Return LookupNoticeValue(Field, notice)
                    Case "BEAM"
                        Return LookupBeamValue(Field, beam)
                    Case "GROUP"
                        Return LookupGroupValue(Field, group)
                    Case "ES"
                        Return LookupESValue(Field, es)
                    Case "EMISS"
                        Return LookupEmissValue(Field, emiss)
                    Case "CUSTOM"
                        ' Custom fields get the optional custom object, which is Nothing unless
                        ' the caller supplies it.
                        Return LookupCustomValue(Field, custom)

                    Case Else
                        Throw New Exception("Unrecognized data field item key.")
                End Select

            End Function
            ''' <summary>
            ''' Reads multi-valued fields; only the GROUP and FREQ tables are handled, and any other
            ''' Table throws.
            ''' </summary>
            Public Function ValueList(ByVal notice As cNoticeData,
                                      ByVal beam As cBeamData,
                                      ByVal group As cGroupData,
                                      ByVal es As cAssociatedEarthStationData,
                                      ByVal emiss As cEmissionData,
                                      ByVal freq As Frequency,
                                      Optional ByVal custom As Object = Nothing) As List(Of IComparable)
                Select Case Table
                    Case "GROUP"
                        Return LookupGroupList(Field, group)
                    Case "FREQ"
                        Return LookupFreqList(Field, freq)
                    Case Else
                        Throw New Exception("Unrecognized data field item key.")
                End Select
            End Function

            ''' <summary>
            ''' Matches on Field and Table only, ignoring Name, Type and isList. Field, Table and
            ''' other must all be non-Nothing, or this throws.
            ''' </summary>
            Public Overloads Function Equals(ByVal other As cDataFieldItem) As Boolean Implements IEquatable(Of cDataFieldItem).Equals
                Return Field.Equals(other.Field) AndAlso Table.Equals(other.Table)
            End Function

            ''' <summary>
            ''' Builds a fresh list on each call with the six notice fields, so callers may change
            ''' it without affecting later calls.
            ''' </summary>
            Public Shared Function NoticeFields(ByVal typData As cDataType) As List(Of cDataFieldItem)
                Return New List(Of cDataFieldItem) From {
                    New cDataFieldItem("Notice ID", "NOTICE", "NTC_ID", typSearchItem.typInteger),
                    New cDataFieldItem("Administration", "NOTICE", "ADM", typSearchItem.typAdmin),
                    New cDataFieldItem("Network Organisation", "NOTICE", "NTWK_ORG", typSearchItem.typString),
                    New cDataFieldItem("Satellite Network Name", "NOTICE", "SAT_NAME", typSearchItem.typString),
                    New cDataFieldItem("Notification Reason", "NOTICE", "NTF_RSN", typSearchItem.typNtfRsn),
                    New cDataFieldItem("Orbital Position", "NOTICE", "ORB_LONG", typSearchItem.typNumeric)
                }
            End Function
            ''' <summary>
            ''' Direction is offered only for All, Appendix8, CoverI and PFDDownlink; every type
            ''' gets Beam Name and Beam Co-Polar Gain after it.
            ''' </summary>
            Public Shared Function BeamFields(ByVal typData As cDataType) As List(Of cDataFieldItem)

                Dim lst As New List(Of cDataFieldItem)

                Select Case typData
                    Case cDataType.All, cDataType.Appendix8, cDataType.CoverI, cDataType.PFDDownlink
                        lst.Add(New cDataFieldItem("Direction", "BEAM", "DIRECTION", typSearchItem.typDirection))
                End Select

                lst.Add(New cDataFieldItem("Beam Name", "BEAM", "NAME", typSearchItem.typString))
                lst.Add(New cDataFieldItem("Beam Co-Polar Gain", "BEAM", "GAIN", typSearchItem.typNumeric))

                Return lst

            End Function
            ''' <summary>
            ''' Satellite noise temperature is added only for All, Appendix8, CoverI and
            ''' PFDDownlink, between the conformity and service area fields, so list order differs
            ''' by type.
            ''' </summary>
            Public Shared Function GroupFields(ByVal typData As cDataType) As List(Of cDataFieldItem)

                Dim lst As New List(Of cDataFieldItem)

                lst.Add(New cDataFieldItem("Group ID", "GROUP", "GRP_ID", typSearchItem.typInteger))
                lst.Add(New cDataFieldItem("Regulatory Date of Receipt", "GROUP", "REGULATORY_DATE_RECEIPT", typSearchItem.typDate))
                lst.Add(New cDataFieldItem("Conformity with RR", "GROUP", "CONFORMITY_WITH_RR", typSearchItem.typConformityWithRR))
                Select Case typData
                    Case cDataType.All, cDataType.Appendix8, cDataType.CoverI, cDataType.PFDDownlink
                        lst.Add(New cDataFieldItem("Satellite Noise Temperature", "GROUP", "NOISE", typSearchItem.typNumeric))
                End Select
                lst.Add(New cDataFieldItem("Service Area Number", "GROUP", "SRV_AREA_NO", typSearchItem.typInteger))
                ' Service Class is flagged as a list and is read through ValueList's GROUP branch.
                lst.Add(New cDataFieldItem("Service Class", "GROUP", "SRV_CLS", typSearchItem.typServiceClass, True))

                Return lst

            End Function
            ''' <summary>
            ''' Earth station fields exist only for All, Appendix8 and PFDDownlink; every other type
            ''' gets an empty list.
            ''' </summary>
            Public Shared Function ESFields(ByVal typData As cDataType) As List(Of cDataFieldItem)


                Dim lst As New List(Of cDataFieldItem)

                Select Case typData

                    Case cDataType.All, cDataType.Appendix8, cDataType.PFDDownlink

                        lst.Add(New cDataFieldItem("Associated Earth Station Name", "ES", "NAME", typSearchItem.typString))
                        lst.Add(New cDataFieldItem("Associated Earth Station Type", "ES", "TYPE", typSearchItem.typAssociatedEarthStation))
                        lst.Add(New cDataFieldItem("Associated Earth Station Noise Temperature", "ES", "NOISE", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Associated Earth Station Antenna", "ES", "ANTENNA", typSearchItem.typString))

                End Select


                Return lst

            End Function
            ''' <summary>
            ''' The emission fields depend on the type: All gets 10, CoverI 8, PFDDownlink 7, and
            ''' Appendix30B_Annex4 and Appendix8 4 each. Every type not listed gets an empty list.
            ''' </summary>
            Public Shared Function EmissFields(ByVal typData As cDataType) As List(Of cDataFieldItem)

                Dim lst As New List(Of cDataFieldItem)


                Select Case typData
                    Case cDataType.All
                        lst.Add(New cDataFieldItem("Emission Name", "EMISS", "NAME", typSearchItem.typString))
                        lst.Add(New cDataFieldItem("Emission Type", "EMISS", "TYPE", typSearchItem.typEmission))
                        lst.Add(New cDataFieldItem("Necessary BW", "EMISS", "NEC_BW", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Max Power", "EMISS", "MAX_POWER", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Min Power", "EMISS", "MIN_POWER", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Max PSD", "EMISS", "MAX_PSD", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Min PSD", "EMISS", "MIN_PSD", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("PSD over BW", "EMISS", "PSD_BW", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("PSD over Narrow BW", "EMISS", "PSD_NBW", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("C/N", "EMISS", "CN", typSearchItem.typNumeric))
                    Case cDataType.Appendix30B_Annex4
                        lst.Add(New cDataFieldItem("Emission Name", "EMISS", "NAME", typSearchItem.typString))
                        lst.Add(New cDataFieldItem("Emission Type", "EMISS", "TYPE", typSearchItem.typEmission))
                        lst.Add(New cDataFieldItem("PSD over BW", "EMISS", "PSD_BW", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("PSD over Narrow BW", "EMISS", "PSD_NBW", typSearchItem.typNumeric))
                    Case cDataType.Appendix8
                        lst.Add(New cDataFieldItem("Emission Name", "EMISS", "NAME", typSearchItem.typString))
                        lst.Add(New cDataFieldItem("Emission Type", "EMISS", "TYPE", typSearchItem.typEmission))
                        lst.Add(New cDataFieldItem("Max PSD", "EMISS", "MAX_PSD", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Min PSD", "EMISS", "MIN_PSD", typSearchItem.typNumeric))
                    Case cDataType.CoverI
                        lst.Add(New cDataFieldItem("Emission Name", "EMISS", "NAME", typSearchItem.typString))
                        lst.Add(New cDataFieldItem("Emission Type", "EMISS", "TYPE", typSearchItem.typEmission))
                        lst.Add(New cDataFieldItem("Necessary BW", "EMISS", "NEC_BW", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Max Power", "EMISS", "MAX_POWER", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Min Power", "EMISS", "MIN_POWER", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Max PSD", "EMISS", "MAX_PSD", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Min PSD", "EMISS", "MIN_PSD", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("C/N", "EMISS", "CN", typSearchItem.typNumeric))
                    Case cDataType.PFDDownlink
                        lst.Add(New cDataFieldItem("Emission Name", "EMISS", "NAME", typSearchItem.typString))
                        lst.Add(New cDataFieldItem("Emission Type", "EMISS", "TYPE", typSearchItem.typEmission))
                        lst.Add(New cDataFieldItem("Necessary BW", "EMISS", "NEC_BW", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Max Power", "EMISS", "MAX_POWER", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Min Power", "EMISS", "MIN_POWER", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Max PSD", "EMISS", "MAX_PSD", typSearchItem.typNumeric))
                        lst.Add(New cDataFieldItem("Min PSD", "EMISS", "MIN_PSD", typSearchItem.typNumeric))
                End Select

                Return lst

            End Function
            ''' <summary>
            ''' A single list-valued frequency band field, read through ValueList's FREQ branch.
            ''' </summary>
            Public Shared Function FrequencyFields() As List(Of cDataFieldItem)


                Dim lst As New List(Of cDataFieldItem)

                lst.Add(New cDataFieldItem("Frequency Band", "FREQ", "BAND", typSearchItem.typFrequencyBand, True))

                Return lst

            End Function
            ''' <summary>
            ''' Only PFDDownlink adds the CUSTOM limit name, which Value resolves from the custom
            ''' object passed to it.
            ''' </summary>
            Public Shared Function OtherFields(ByVal typData As cDataType) As List(Of cDataFieldItem)
                Dim lst As New List(Of cDataFieldItem)

                Select Case typData
                    Case cDataType.PFDDownlink
                        lst.Add(New cDataFieldItem("Limit Name", "CUSTOM", "PFDLIMITNAME", typSearchItem.typString))
                End Select

                Return lst

            End Function
            ''' <summary>
            ''' Reads one notice value by field code. A Nothing notice gives Nothing, which ItemKey
            ''' sorts first and shows as "(none)". An unknown code throws.
            ''' </summary>
            Private Function LookupNoticeValue(ByVal strKey As String, ByVal obj As cNoticeData) As IComparable
                Dim value As IComparable
                If obj Is Nothing Then Return Nothing
                Select Case strKey
                    Case "NTC_ID"
                        ' Value-typed properties are boxed through CType so that all cases return
                        ' a single IComparable.
                        value = CType(obj.NoticeID, IComparable)
                    Case "ADM"
                        value = obj.Admin
                    Case "NTWK_ORG"
                        value = obj.NetworkOrganisation
                    Case "SAT_NAME"
                        value = obj.SatelliteNetworkName
                    Case "NTF_RSN"
                        value = CType(obj.NotificationReason, IComparable)
                    Case "ORB_LONG"
                        value = CType(obj.OrbitalPosition, IComparable)
                    Case Else
                        Throw New Exception("Field not known")
                End Select

                Return value
            End Function

        End Class
    End Class
End Namespace
