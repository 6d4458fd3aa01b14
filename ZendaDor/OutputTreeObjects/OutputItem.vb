' Represents one result row as an ordered list of criteria values, one per output column of the
' SQL search that produced it, and sorts, compares and formats those rows. The nested CustomSorter
' and CustomNodeSorter each hold a column-index-to-SortOrder map that Update rebuilds. Their
' Compare applies that map either to OutputItem objects directly or to tree nodes whose Tag holds
' one, and LabelItem nodes are put at the top. ToString either joins the raw values or, in long
' form, pairs each value with the search's output expression at the same index and appends a
' description.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace OutputTreeObjects
<Serializable()>
Public Class OutputItem
    Inherits SearchResult
    Implements IEquatable(Of OutputItem)
    Implements IComparable(Of OutputItem)

    ''' <summary>
    ''' Position i holds the value for output column i of the search. The column sorters, Equals,
    ''' CompareTo and the long-form ToString all index this list by that position.
    ''' </summary>
    Public Data As New List(Of zendador.SQL.Search.interfaceCriteriaValue)
    Const DELIMITER As String = ", "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a single-column row whose one value is the given text as a string expression.
    ''' </summary>
    Public Sub New(strName As String)
        Data.Add(New SQL.Search.SQLValue(strName, SQL.Search.typExpression.typString))
    End Sub

    ''' <summary>
    ''' Copies the same SearchResult fields as DataSourceItem.Clone. Each value is cloned, and the
    ''' sort map goes into a new dictionary, so sorting the clone does not change the source.
    ''' threadKey is not copied.
    ''' </summary>
    Public Overrides Function Clone() As TreeItem
        Dim objClone As New OutputItem
        With objClone
            For Each objData In Data
                .Data.Add(objData.Clone)
            Next


            If Not Search Is Nothing Then .Search = Search.Clone
            .startTime = startTime
            .endTime = endTime
            If Not dictSort Is Nothing Then
                objClone.dictSort = New Dictionary(Of Integer, SortOrder)
                For Each objSort In dictSort
                    objClone.dictSort.Add(objSort.Key, objSort.Value)
                Next
            End If
        End With
        Return MyBase.Clone(objClone)
    End Function

    'define class to sort based on data in the dataview
    <Serializable()>
    Public Class CustomSorter
        Implements IComparer(Of OutputItem)

        ''' <summary>
        ''' Maps a column index to its sort direction. Update keeps exactly one entry after the
        ''' single-column overloads.
        ''' </summary>
        Public dictData As New Dictionary(Of Integer, SortOrder)
        Private objComparer As New CaseInsensitiveComparer

        ''' <summary>
        ''' Implements the click-to-toggle behaviour on one column. If the only sorted column is
        ''' _column and it is ascending, it becomes descending. In every other case it becomes
        ''' ascending: a descending sort on _column, another column, no entries, or several entries.
        ''' For example, {2: Ascending} becomes {2: Descending} with Update(2) and {3: Ascending}
        ''' with Update(3).
        ''' </summary>
        Public Sub Update(_column As Integer)

            If dictData.Count = 1 Then 'only one dictData, meaning only one column sorted
                If dictData.First.Key = _column Then
                    If dictData.First.Value = SortOrder.Ascending Then
                        Call Update(_column, SortOrder.Descending)
                    Else
                        Call Update(_column, SortOrder.Ascending)
                    End If
                Else
                    Call Update(_column, SortOrder.Ascending)
                End If
            Else
                Call Update(_column, SortOrder.Ascending)
            End If
        End Sub

        Public Sub Update(_column As Integer, _sortOrder As SortOrder)
            dictData.Clear()
            dictData.Add(_column, _sortOrder)
        End Sub

        ''' <summary>
        ''' Replaces the map with a copy of the given one so the caller's dictionary is not shared.
        ''' Nothing clears all sorting.
        ''' </summary>
        Public Sub Update(_dictData As Dictionary(Of Integer, SortOrder))
            dictData.Clear()
            If Not _dictData Is Nothing Then
                For Each item In _dictData
                    dictData.Add(item.Key, item.Value)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Walks the sort columns in the dictionary's enumeration order, and the first column that
        ''' gives a nonzero result decides. A column missing from either row counts as equal.
        ''' intReturn is always 0 when a column is reached, because the loop exits on any nonzero
        ''' value, so values that are not IComparable also count as equal. The
        ''' CaseInsensitiveComparer defers to the values' own IComparable when they are not strings.
        ''' Example: for a column marked Descending where x's value compares greater (1), the result
        ''' is negated to -1, so x sorts before y.
        ''' </summary>
        Public Function Compare(x As OutputItem, y As OutputItem) As Integer Implements IComparer(Of OutputItem).Compare
            Dim intReturn As Integer

            If Not dictData Is Nothing AndAlso dictData.Count > 0 Then

                For Each objData In dictData
                    Dim _column As Integer = objData.Key
                    If x.Data.Count > _column AndAlso y.Data.Count > _column Then
                        If TypeOf (x.Data(_column)) Is IComparable AndAlso TypeOf (y.Data(_column)) Is IComparable Then
                            'compare values
                            intReturn = objComparer.Compare(CType(x.Data(_column), IComparable), CType(y.Data(_column), IComparable))
                        End If
                        If intReturn Then
                            If objData.Value = SortOrder.Descending Then intReturn = 0 - intReturn
                        End If
                    Else
                        intReturn = 0
                    End If

                    If intReturn Then Exit For
                Next
                Return intReturn
            Else
                Return 0 'nothing to sort
            End If
        End Function

    End Class

    <Serializable()>
    Public Class CustomNodeSorter
        Implements IComparer(Of TreeNode)

        ''' <summary>
        ''' Same column-to-direction map as CustomSorter. Only nodes whose Tag is an OutputItem are
        ''' ordered by it.
        ''' </summary>
        Public dictData As New Dictionary(Of Integer, SortOrder)
        Private objComparer As New CaseInsensitiveComparer

        ''' <summary>
        ''' Same toggle rule as CustomSorter.Update: the only sorted column flips between Ascending
        ''' and Descending, and any other column, or any other map size, resets to that column
        ''' Ascending.
        ''' </summary>
        Public Sub Update(_column As Integer)

            If dictData.Count = 1 Then 'only one dictData, meaning only one column sorted
                If dictData.First.Key = _column Then
                    If dictData.First.Value = SortOrder.Ascending Then
                        Call Update(_column, SortOrder.Descending)
                    Else
                        Call Update(_column, SortOrder.Ascending)
                    End If
                Else
                    Call Update(_column, SortOrder.Ascending)
                End If
            Else
                Call Update(_column, SortOrder.Ascending)
            End If
        End Sub

        Public Sub Update(_column As Integer, _sortOrder As SortOrder)
            dictData.Clear()
            dictData.Add(_column, _sortOrder)
        End Sub

        Public Sub Update(_dictData As Dictionary(Of Integer, SortOrder))
            dictData.Clear()
            If Not _dictData Is Nothing Then
                For Each item In _dictData
                    dictData.Add(item.Key, item.Value)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Orders tree nodes. Two OutputItem tags are compared column by column exactly as in
        ''' CustomSorter.Compare. A LabelItem sorts before any non-label node, so header labels stay
        ''' on top. Two labels reach the final Return Nothing, which is 0 for an Integer. A null
        ''' node, or other tag combinations, also gives 0.
        ''' </summary>
        Public Function Compare(x As TreeNode, y As TreeNode) As Integer Implements IComparer(Of TreeNode).Compare
            Dim intReturn As Integer

            If x IsNot Nothing AndAlso y IsNot Nothing Then 'neither x nor y are nothing
                'sort output items
                If TypeOf x.Tag Is OutputItem AndAlso TypeOf y.Tag Is OutputItem Then
                    'get the output items
                    Dim itemX As OutputItem = CType(x.Tag, OutputItem)
                    Dim itemY As OutputItem = CType(y.Tag, OutputItem)


                    If Not dictData Is Nothing AndAlso dictData.Count > 0 Then

                        For Each objData In dictData
                            Dim _column As Integer = objData.Key
                            If itemX.Data.Count > _column AndAlso itemY.Data.Count > _column Then
                                If TypeOf (itemX.Data(_column)) Is IComparable AndAlso TypeOf (itemY.Data(_column)) Is IComparable Then
                                    'compare values
                                    intReturn = objComparer.Compare(CType(itemX.Data(_column), IComparable), CType(itemY.Data(_column), IComparable))
                                End If
                                If intReturn Then
                                    If objData.Value = SortOrder.Descending Then intReturn = 0 - intReturn
                                End If
                            Else
                                intReturn = 0
                            End If

                            If intReturn Then Exit For
                        Next
                        Return intReturn
                    Else
                        Return 0 'nothing to sort
                    End If

                ElseIf TypeOf x.Tag Is LabelItem AndAlso Not TypeOf y.Tag Is LabelItem Then 'x is a label item, y is an output item
                    Return -1 'move label to the top
                ElseIf TypeOf y.Tag Is LabelItem Then 'y is a label item
                    Dim itemX As LabelItem = TryCast(x.Tag, LabelItem)
                    If itemX Is Nothing Then Return 1 'move label to the top

                Else
                    Return 0
                End If

            Else
                Return 0
            End If

            Return Nothing
        End Function


    End Class

    Public Overrides Function ToString() As String
        Return ToString(DELIMITER)
    End Function
    ''' <summary>
    ''' Joins each value's ToString with the given delimiter. An empty Data list gives an empty
    ''' string.
    ''' </summary>
    Public Overloads Function ToString(strDelimiter As String) As String
        Dim lstValues As New List(Of String)

        For Each objData In Data
            lstValues.Add(objData.ToString)
        Next

        Return Join(lstValues.ToArray, strDelimiter)
    End Function

    ''' <summary>
    ''' Long form needs the search's Output list to line up one-to-one with Data, because value i is
    ''' described using output expression i. A missing search or output list, or a count mismatch,
    ''' throws instead of guessing the pairing. Short form ignores objSearch.
    ''' </summary>
    Public Overloads Function ToString(objSearch As SQL.Search, blnLongForm As Boolean, Optional strDelimiter As String = DELIMITER) As String
        If blnLongForm Then
            Dim lstValues As New List(Of String)

            If Not objSearch Is Nothing AndAlso Not objSearch.Output Is Nothing AndAlso objSearch.Output.Count = Data.Count Then

                'get long form value
                For i As Integer = 0 To Data.Count - 1
                    lstValues.Add(SearchOutputLongForm(objSearch.Output(i), Data(i)))
                Next

                Return Join(lstValues.ToArray, strDelimiter)
            Else
                Throw New Exception("Error outputting search data")
            End If

        Else
            Return Me.ToString(strDelimiter)
        End If
    End Function

    Public Overrides Function ImageKey() As String
        If Search Is Nothing Then Return MyBase.ImageKey()
        If Search.Criteria Is Nothing Then Return MyBase.ImageKey()
        Return GetType(OutputItem).FullName & "CRITERIA"
    End Function

    Public Overrides Function SelectedImageKey() As String
        Return ImageKey()
    End Function

    ''' <summary>
    ''' Rows are equal only when they have the same number of values and each pair is equal by the
    ''' values' own Equals, in order. The search and times are not compared.
    ''' </summary>
    Public Overloads Function Equals(other As OutputItem) As Boolean Implements IEquatable(Of OutputItem).Equals
        If other Is Nothing Then Return False
        If other Is Me Then Return True
        If Not Data.Count = other.Data.Count Then Return False
        For iCount As Integer = 0 To Data.Count - 1
            If Not Data(iCount).Equals(other.Data(iCount)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compares the rows column by column over the shorter length, and the first nonzero result
    ''' decides. Pairs that are not both IComparable are skipped. Rows that match on the shared
    ''' columns return 0 even if their lengths differ. For example, ["a"] against ["a","b"] gives 0.
    ''' </summary>
    Function CompareTo(other As OutputItem) As Integer Implements IComparable(Of OutputItem).CompareTo
        For i As Integer = 0 To Math.Min(Data.Count, other.Data.Count) - 1
            Dim objData As SQL.Search.interfaceCriteriaValue = Data(i)
            Dim objOther As SQL.Search.interfaceCriteriaValue = other.Data(i)
            If TypeOf objData Is IComparable AndAlso TypeOf objOther Is IComparable Then
                With CType(objData, IComparable)
                    Dim intComparison As Integer = .CompareTo(CType(objOther, IComparable))
                    If intComparison <> 0 Then Return intComparison
                End With
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Builds the "value (description)" text for one output column. A description is attempted only
    ''' when the expression refers to exactly one table field written as table.column, with square
    ''' brackets removed. For example, "[t].[adm]" gives table t and column adm. The column name
    ''' picks the source of the description: a reference-table row on Main, an enum parsed from the
    ''' value and turned into text, or a longitude suffix. If nothing is found, only the raw value
    ''' is returned.
    ''' </summary>
    Private Function SearchOutputLongForm(objExpression As SQL.Search.SQLExpression, objOutput As SQL.Search.interfaceCriteriaValue) As String
        Dim strLookup As String = ""
        Dim lstFields As HashSet(Of String) = objExpression.RetrieveTableFields
        If lstFields.Count = 1 Then
            Dim lstFieldName As List(Of String) = Split(lstFields(0), ".").ToList
            ' Field names that do not split into exactly two parts on "." get no description.
            If lstFieldName.Count = 2 Then
                Dim strTableName As String = lstFieldName(0).Replace("[", "").Replace("]", "")
                Dim strColumnName As String = lstFieldName(1).Replace("[", "").Replace("]", "")

                Select Case strColumnName
                    Case "adm"
                        ' Only the first matched row's adm_name_e is used; no match, or a null
                        ' value, leaves the description empty.
                        Dim objLookup As Dictionary(Of String, Object) = Main.ITU_REFDB_ADM.LookupFromKey("adm", objOutput.ToString)
                        If Not objLookup Is Nothing AndAlso objLookup.Count > 0 Then
                            Dim objValue = objLookup.Item("adm_name_e")
                            If Not objValue Is Nothing Then
                                strLookup = objValue.ToString
                            End If
                        End If
                    Case "ctry"
                        Dim objLookup = Main.ITU_REFDB_CTRY.Lookup("ctry", objOutput.ToString)
                        ' Unlike the keyed lookups, a country description is used only when
                        ' exactly one row matches; zero or several matches leave it empty.
                        If Not objLookup Is Nothing AndAlso objLookup.Count > 0 AndAlso objLookup.Count = 1 Then
                            Dim objValue = objLookup(0).Item("ctry_name_e")
                            If Not objValue Is Nothing Then
                                strLookup = objValue.ToString
                            End If
                        End If
                    Case "ntc_type"
                        Dim objLookup As FilingData.NoticeData.typNoticeType = FilingData.NoticeData.NoticeType(objOutput.ToString)
                        ' The enum's TypeConverter produces the text, so the description follows
                        ' that converter; by default an enum converter gives the member name.
                        strLookup = TypeDescriptor.GetConverter(GetType(FilingData.NoticeData.typNoticeType)).ConvertToString(objLookup)
                    Case "ntf_rsn"
                        Dim objLookup As FilingData.NoticeData.typNotificationReason = FilingData.NoticeData.NotificationReason(objOutput.ToString)
                        strLookup = TypeDescriptor.GetConverter(GetType(FilingData.NoticeData.typNotificationReason)).ConvertToString(objLookup)
                    Case "plan_id"
                        Dim objLookup As FilingData.NoticeData.typPlanID = FilingData.NoticeData.PlanID(objOutput.ToString)
                        strLookup = TypeDescriptor.GetConverter(GetType(FilingData.NoticeData.typPlanID)).ConvertToString(objLookup)
                    Case "stn_cls"
                        Dim objLookup As Dictionary(Of String, Object) = Main.ITU_REFDB_STNCLS.LookupFromKey("stn_cls", objOutput.ToString)
                        If Not objLookup Is Nothing AndAlso objLookup.Count > 0 Then
                            Dim objValue = objLookup.Item("desc_e")
                            If Not objValue Is Nothing Then
                                strLookup = objValue.ToString
                            End If
                        End If
                    Case "nat_srv"
                        Dim objLookup As Dictionary(Of String, Object) = Main.ITU_REFDB_NATSRV.LookupFromKey("nat_srv", objOutput.ToString)
                        If Not objLookup Is Nothing AndAlso objLookup.Count > 0 Then
                            Dim objValue = objLookup.Item("desc_e")
                            If Not objValue Is Nothing Then
                                strLookup = objValue.ToString
                            End If
                        End If
                    ' The value is parsed as a Single and the sign becomes a hemisphere. For
                    ' example, "-12.5" gives "12.5 W" and a final "-12.5 (12.5 W)" where the
                    ' current culture uses a dot for decimals. 0 gives " E". Text that does not
                    ' parse gets no description.
                    Case "long_nom"
                        Dim sngLongitude As Single
                        If Single.TryParse(objOutput.ToString, sngLongitude) Then
                            If sngLongitude < 0 Then
                                strLookup = Math.Abs(sngLongitude) & " W"
                            Else
                                strLookup = Math.Abs(sngLongitude) & " E"
                            End If
                        End If
                    Case "polar_type"
                        Dim objLookup As FilingData.GroupData.typPolarisation = FilingData.GroupData.PolarisationType(objOutput.ToString)
                        strLookup = TypeDescriptor.GetConverter(GetType(FilingData.GroupData.typPolarisation)).ConvertToString(objLookup)
                    Case "fdg_reg"
                        Dim objLookup As FilingData.GroupData.typFindingsConformityWithRR = FilingData.GroupData.FindingsConformityWithRR(objOutput.ToString)
                        strLookup = TypeDescriptor.GetConverter(GetType(FilingData.GroupData.typFindingsConformityWithRR)).ConvertToString(objLookup)
                    ' The same column name needs different enums depending on the table. Tables
                    ' other than e_as_stn and s_as_stn get no description.
                    Case "stn_type"
                        Select Case strTableName
                            Case "e_as_stn"
                                Dim objLookup As FilingData.AssociatedEarthStationData.typAssociatedEarthStation = _
                                    FilingData.AssociatedEarthStationData.Type(objOutput.ToString)
                                strLookup = TypeDescriptor.GetConverter(GetType(FilingData.AssociatedEarthStationData.typAssociatedEarthStation)).ConvertToString(objLookup)
                            Case "s_as_stn"
                                Dim objLookup As FilingData.AssociatedSpaceStationData.typStationType = _
                                    FilingData.AssociatedSpaceStationData.StationType(objOutput.ToString)
                                strLookup = TypeDescriptor.GetConverter(GetType(FilingData.AssociatedSpaceStationData.typStationType)).ConvertToString(objLookup)
                        End Select
                    Case "design_emi"
                        Dim objLookup As FilingData.EmissionData.typCarrier = FilingData.EmissionData.EmissionType(objOutput.ToString)
                        strLookup = TypeDescriptor.GetConverter(GetType(FilingData.EmissionData.typCarrier)).ConvertToString(objLookup)
                End Select

            End If
        End If

        ' An empty lookup means no description was found, so the value is shown on its own without
        ' empty brackets.
        If strLookup = "" Then
            Return objOutput.ToString
        Else
            Return objOutput.ToString & " (" & strLookup & ")"
        End If

    End Function

End Class

End Namespace
