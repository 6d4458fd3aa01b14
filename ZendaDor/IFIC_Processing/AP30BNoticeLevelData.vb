' Groups degradation results for each affected notice into one container per frequency band, built
' from filing data by ConstructFromITUData. That method walks each Annex 4 result and maps its
' band text to an enumFreqBand. It then finds or creates the band container and, within it, the
' Item for the notice, and keeps the largest value seen for each degradation field. Shared helpers
' scan a list of band containers to say whether any needs a comment, to list the bands or to find
' one band. Clone copies each container and item, so the copy can be changed without touching the
' original.
Namespace IFIC_Processing
    <Serializable()>
    Public Class AP30BNoticeLevelData
        Implements IComparable(Of AP30BNoticeLevelData)
        'This class will hold the data for a list of notices of a specific frequency band

        Public Enum enumFreqBand As Byte
            ''' <summary>
            ''' None collects every result whose band text ConstructFromITUData does not recognise,
            ''' so those results still land together in one container.
            ''' </summary>
            None = 0
            CBand = 1
            KuBand = 2
        End Enum

        <Serializable()>
        Public Class Item
            Implements IComparable(Of Item)

            Public NoticeID As Integer
            ''' <summary>
            ''' Stays -1 unless the two-argument constructor sets it; CompareTo uses it only to
            ''' break ties between equal NoticeIDs.
            ''' </summary>
            Public Index As Integer = -1 'this index will be used as a temporary index for lookup
            ''' <summary>
            ''' Each degradation value stays Nothing until a result supplies one, and
            ''' ConstructFromITUData only ever raises it, so it ends up holding the largest value
            ''' seen.
            ''' </summary>
            Public degDownTP As Single? = Nothing
            Public degDownGP As Single? = Nothing
            Public degUp As Single? = Nothing
            Public degAgg As Single? = Nothing

            Public Sub New(_NoticeID As Integer)
                NoticeID = _NoticeID
            End Sub

            Public Sub New(_NoticeID As Integer, _Index As Integer)
                NoticeID = _NoticeID
                Index = _Index
            End Sub

            ''' <summary>
            ''' The larger of the two downlink values when both are set, the one that is set
            ''' otherwise, and Nothing when neither is. For example, TP 1.5 and GP 2.0 give 2.0,
            ''' while TP 1.5 and GP Nothing give 1.5.
            ''' </summary>
            Public Function MaxDown() As Single?
                If (degDownTP.HasValue AndAlso degDownGP.HasValue) Then
                    Return Math.Max(degDownTP.Value, degDownGP.Value)
                ElseIf degDownTP.HasValue Then
                    Return degDownTP
                ElseIf degDownGP.HasValue Then
                    Return degDownGP
                Else
                    Return Nothing
                End If
            End Function

            ''' <summary>
            ''' Returns True for every item, so a band's RequireComment is True whenever its Data
            ''' holds at least one item.
            ''' </summary>
            Public Function RequireComment() As Boolean
                Return True
            End Function

            Public Function OptionalComment() As Boolean
                Return False
            End Function

            ''' <summary>
            ''' Copies every field, Index included; all fields are value types, so the clone shares
            ''' no state with the source.
            ''' </summary>
            Public Function Clone() As Item
                Return New Item(NoticeID) With {
                    .degDownTP = degDownTP,
                    .degDownGP = degDownGP,
                    .degUp = degUp,
                    .degAgg = degAgg,
                    .Index = Index
                    }
            End Function


            ''' <summary>
            ''' Orders by NoticeID first, then by Index; for example, (5, -1) sorts before (5, 0),
            ''' which sorts before (6, -1).
            ''' </summary>
            Public Function CompareTo(other As Item) As Integer Implements IComparable(Of Item).CompareTo
                If NoticeID <> other.NoticeID Then
                    Return NoticeID.CompareTo(other.NoticeID)
                Else
                    Return Index.CompareTo(other.Index)
                End If
            End Function
        End Class

        ''' <summary>
        ''' FindDataByFreqBand returns the first match, so a list should hold one container per
        ''' band; ConstructFromITUData keeps that rule by looking a band up before creating it.
        ''' </summary>
        Public freqBand As enumFreqBand
        Public Data As List(Of Item)

        Public Sub New(_freqBand As enumFreqBand)
            Data = New List(Of Item)
            freqBand = _freqBand
        End Sub

        ''' <summary>
        ''' Linear scan that returns the first item with this NoticeID, or Nothing;
        ''' ConstructFromITUData relies on Nothing to decide when to add a new item.
        ''' </summary>
        Public Function FindItem(NoticeID As Integer) As Item
            For Each d In Data
                If d.NoticeID = NoticeID Then
                    Return d
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' NoticeIDs come back in Data order, and any repeats in Data are kept.
        ''' </summary>
        Public Function RetrieveNoticeList() As List(Of Integer)
            Dim lst = New List(Of Integer)
            For Each d In Data
                lst.Add(d.NoticeID)
            Next
            Return lst
        End Function

        Public Function RequireComment() As Boolean
            ' Stops at the first item that needs a comment; a Data list set to Nothing gives False
            ' instead of throwing.
            If Data IsNot Nothing Then
                For Each item In Data
                    If item.RequireComment Then Return True
                Next
            End If
            Return False
        End Function

        Public Function RequireSpaceCom() As Boolean
            Return False
        End Function

        Public Function OptionalComment() As Boolean
            Return False
        End Function

        Public Function Clone() As AP30BNoticeLevelData
            Dim newObj = New AP30BNoticeLevelData(freqBand)
            For Each d In Data
                newObj.Data.Add(d.Clone)
            Next
            Return newObj
        End Function

        ''' <summary>
        ''' Compares by band alone, so None (0) sorts before CBand (1), which sorts before KuBand
        ''' (2); the items are ignored.
        ''' </summary>
        Public Function CompareTo(other As AP30BNoticeLevelData) As Integer Implements IComparable(Of AP30BNoticeLevelData).CompareTo
            Return freqBand.CompareTo(other.freqBand)
        End Function

        ''' <summary>
        ''' True as soon as any container in the list needs a comment; a Nothing or empty list gives
        ''' False.
        ''' </summary>
        Public Shared Function RequireComment(lst As List(Of AP30BNoticeLevelData)) As Boolean
            If lst IsNot Nothing Then
                For Each data As AP30BNoticeLevelData In lst
                    If data.RequireComment Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' The instance RequireSpaceCom and OptionalComment always return False, so these shared
        ''' versions return False for any list.
        ''' </summary>
        Public Shared Function RequireSpaceCom(lst As List(Of AP30BNoticeLevelData)) As Boolean
            If lst IsNot Nothing Then
                For Each data As AP30BNoticeLevelData In lst
                    If data.RequireSpaceCom Then Return True
                Next
            End If
            Return False
        End Function

        Public Shared Function OptionalComment(lst As List(Of AP30BNoticeLevelData)) As Boolean
            If lst IsNot Nothing Then
                For Each data As AP30BNoticeLevelData In lst
                    If data.OptionalComment Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' One entry per container, in list order; a Nothing list yields an empty list, not
        ''' Nothing.
        ''' </summary>
        Public Shared Function RetrieveFreqBandList(lst As List(Of AP30BNoticeLevelData)) As List(Of enumFreqBand)
            Dim result As New List(Of enumFreqBand)
            If lst IsNot Nothing Then
                For Each d In lst
                    result.Add(d.freqBand)
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Returns the first container whose band matches, or Nothing when there is none or the
        ''' list is Nothing.
        ''' </summary>
        Public Shared Function FindDataByFreqBand(freqBand As enumFreqBand, lst As List(Of AP30BNoticeLevelData)) As AP30BNoticeLevelData
            If lst IsNot Nothing Then
                For Each d In lst
                    If d.freqBand.Equals(freqBand) Then Return d
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' When lstNoticeID is Nothing, every usable result is taken; otherwise only results whose
        ''' affected notice is in that list are taken.
        ''' </summary>
        Public Shared Function ConstructFromITUData(obj As FilingData.NoticeData, Optional lstNoticeID As List(Of Integer?) = Nothing) As List(Of AP30BNoticeLevelData)
            Dim result As New List(Of AP30BNoticeLevelData)

            'ITU data
            For Each _data In obj.AP30BAnnex4Results
                Dim newNoticeID = _data.AffectedNoticeID
                Dim newDegDownTP = _data.DegredationDownlinkTP
                Dim newDegDownGP = _data.DegredationDownlinkGP
                Dim newDegUp = _data.DegredationUplink
                Dim newdegAgg = _data.DegredationAggregate
                Dim _freqBand = enumFreqBand.None
                ' Only "6/4" and "13/10-11" are mapped; any other text leaves the band as None.
                Select Case _data.FreqBand
                    Case "6/4"
                        _freqBand = enumFreqBand.CBand
                    Case "13/10-11"
                        _freqBand = enumFreqBand.KuBand
                End Select

                ' Skips results with no notice ID or with all four degradations Nothing, so every
                ' item created holds at least one value.
                If Not newNoticeID Is Nothing AndAlso
                    (newDegDownTP IsNot Nothing OrElse newDegDownGP IsNot Nothing OrElse newDegUp IsNot Nothing OrElse newdegAgg IsNot Nothing) Then
                    'All entries must have either filed or potential NoticeID

                    If lstNoticeID Is Nothing OrElse lstNoticeID.Contains(newNoticeID.Value) Then
                        'the notice ID must be in the AffectedList

                        'Find the proper NoticeLevelData

                        Dim noticeLevelData = AP30BNoticeLevelData.FindDataByFreqBand(_freqBand, result)
                        ' The first usable result for a band creates that band's container; later
                        ' results reuse it.
                        If noticeLevelData Is Nothing Then
                            noticeLevelData = New AP30BNoticeLevelData(_freqBand)
                            result.Add(noticeLevelData)
                        End If

                        Dim newItem = noticeLevelData.FindItem(newNoticeID.Value)
                        If newItem Is Nothing Then
                            newItem = New AP30BNoticeLevelData.Item(newNoticeID.Value)
                            noticeLevelData.Data.Add(newItem)
                        End If

                        'Update the data

                        If newDegDownTP IsNot Nothing Then
                            ' Each field keeps its own maximum. For notice 7 in CBand with
                            ' degDownTP results 0.8, 1.2 and 0.5, the item ends at 1.2, and a
                            ' later Nothing leaves it unchanged. Because fields update
                            ' independently, one item can combine maxima taken from different
                            ' results.
                            If newItem.degDownTP Is Nothing OrElse newItem.degDownTP.Value < newDegDownTP.Value Then
                                newItem.degDownTP = newDegDownTP
                            End If
                        End If
                        If newDegDownGP IsNot Nothing Then
                            If newItem.degDownGP Is Nothing OrElse newItem.degDownGP.Value < newDegDownGP.Value Then
                                newItem.degDownGP = newDegDownGP
                            End If
                        End If
                        If newDegUp IsNot Nothing Then
                            If newItem.degUp Is Nothing OrElse newItem.degUp.Value < newDegUp.Value Then
                                newItem.degUp = newDegUp
                            End If
                        End If
                        If newdegAgg IsNot Nothing Then
                            If newItem.degAgg Is Nothing OrElse newItem.degAgg.Value < newdegAgg.Value Then
                                newItem.degAgg = newdegAgg
                            End If
                        End If
                    End If
                End If
            Next

            ' Containers appear in the order their band was first seen, and items in the order
            ' their notice first appeared.
            Return result
        End Function

    End Class

End Namespace
