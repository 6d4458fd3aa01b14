' Groups the SPS results of a notice by frequency band, keeping one Item per affected notice with
' the largest EPM degradation and PFD excess seen. ConstructFromITUData maps each result's band
' string to enumFreqBand, reuses or adds the group for that band and the item for that notice, and
' raises the stored values when a larger one arrives. The comment queries have the same shape as
' NoticeLevelData but return fixed answers: every item requires a comment, every group requires a
' space comment, and none is optional.
Namespace IFIC_Processing
<Serializable()> Public Class SPSNoticeLevelData
    Implements IComparable(Of SPSNoticeLevelData)

    Public Enum enumFreqBand As Byte
        None = 0
        Band14G = 1
        Band17G = 2
    End Enum
    ''' <summary>
    ''' Group key: FindDataByFreqBand matches on it, and CompareTo orders groups by its byte value,
    ''' with None 0, Band14G 1 and Band17G 2.
    ''' </summary>
    Public freqBand As enumFreqBand
    Public Data As List(Of Item)

    '=> Constructor
    Public Sub New(ByVal _freqBand As enumFreqBand)
        ' Data starts empty and non-null for every constructed group.
        Data = New List(Of Item)
        freqBand = _freqBand
    End Sub
    '=> Find Item function for a given data and noticeid
    Public Function FindItem(ByVal NoticeID As Integer) As Item
        ' Returns the first item with this notice ID, or Nothing; ConstructFromITUData keeps
        ' notice IDs unique within a group.
        For Each it In Data
            If it.NoticeID = NoticeID Then
                Return it
            End If
        Next

        Return Nothing
    End Function

    Public Function RetrieveNoticeList() As List(Of Integer)
        Dim res As New List(Of Integer)
        For Each it In Data
            res.Add(it.NoticeID)
        Next
        Return res
    End Function

    '=> Return true if a comment is required for at least one item in the data
    Public Function RequireComment() As Boolean
        ' Item.RequireComment is always True, so this is True exactly when Data holds at least one
        ' item.
        If Data IsNot Nothing Then
            For Each it In Data
                If it.RequireComment Then Return True
            Next
        End If

        Return False
    End Function
    Public Function RequireSpaceCom() As Boolean
        ' Always True regardless of band or content, so the shared RequireSpaceCom is True for any
        ' non-empty list of groups, even groups with no items.
        Return True
    End Function

    Public Function OptionalComment() As Boolean
        ' Always False, so the shared OptionalComment always returns False.
        Return False
    End Function

    '=> Clone function
    Public Function Clone() As SPSNoticeLevelData
        Dim res As New SPSNoticeLevelData(freqBand)
        For Each it In Data
            res.Data.Add(it.Clone)
        Next
        Return res
    End Function

    ''' <summary>
    ''' These shared overloads return True if any group answers True, and False for Nothing or an
    ''' empty list.
    ''' </summary>
    Public Shared Function RequireComment(ByVal lst As List(Of SPSNoticeLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each d In lst
                If d.RequireComment Then Return True
            Next
        End If

        Return False
    End Function
    Public Shared Function RequireSpaceCom(ByVal lst As List(Of SPSNoticeLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each d In lst
                If d.RequireSpaceCom Then Return True
            Next
        End If

        Return False
    End Function

    Public Shared Function OptionalComment(ByVal lst As List(Of SPSNoticeLevelData)) As Boolean
        If lst IsNot Nothing Then
            For Each d In lst
                If d.OptionalComment Then Return True
            Next
        End If

        Return False
    End Function

    Public Shared Function RetrieveFreqBandList(ByVal lst As List(Of SPSNoticeLevelData)) As List(Of enumFreqBand)
        Dim res As New List(Of enumFreqBand)
        If lst IsNot Nothing Then
            For Each d In lst
                res.Add(d.freqBand)
            Next
        End If
        Return res
    End Function

    Public Shared Function FindDataByFreqBand(ByVal freqBand As enumFreqBand,
                                               ByVal lst As List(Of SPSNoticeLevelData)) As SPSNoticeLevelData
        If lst IsNot Nothing Then
            For Each d In lst
                If d.freqBand.Equals(freqBand) Then Return d
            Next
        End If

        Return Nothing
    End Function

    '=> IComparable interface
    Public Function CompareTo(ByVal other As SPSNoticeLevelData) As Integer Implements IComparable(Of SPSNoticeLevelData).CompareTo
        Return freqBand.CompareTo(other.freqBand)
    End Function

    ' -------------------------------------------
    ' SPS functions
    ' -------------------------------------------
    Public Shared Function ConstructFromITUData(ByVal obj As FilingData.NoticeData,
                                                Optional ByVal lstNoticeID As List(Of Integer?) = Nothing) _
                                                As List(Of SPSNoticeLevelData)
        ' Results that lack a notice ID, or have neither an EPM nor a PFD value, are skipped; a
        ' Nothing lstNoticeID accepts every notice.
        Dim res As New List(Of SPSNoticeLevelData)

        For Each result In obj.SPSResults
            '=> Retrieve result
            Dim NoticeID = result.AffectedNoticeID
            Dim epm = result.EPMDegredation
            Dim pfd = result.PFDExcess
            Dim freq = result.FreqBand

            If NoticeID.HasValue Then
                If epm.HasValue OrElse pfd.HasValue Then
                    If lstNoticeID Is Nothing OrElse lstNoticeID.Contains(NoticeID.Value) Then
                        '=> Retrieve band
                        Dim band = enumFreqBand.None
                        ' Strings other than "14 G" and "17 G", including Nothing, leave band at
                        ' None, so all such results share the None group.
                        If freq = "14 G" Then band = enumFreqBand.Band14G
                        If freq = "17 G" Then band = enumFreqBand.Band17G
                        ' -------------------------------------------
                        ' Locate the res.data to put the info
                        ' -------------------------------------------
                        Dim dat = New SPSNoticeLevelData(band)
                        ' A fresh group is built first but added only when the band is new;
                        ' otherwise it is dropped in favour of the existing group, so each band
                        ' appears once in the result.
                        If RetrieveFreqBandList(res).Contains(band) Then
                            dat = FindDataByFreqBand(band, res)
                        Else
                            res.Add(dat)
                        End If

                        Dim notice = dat.FindItem(NoticeID.Value)
                        If notice Is Nothing Then
                            notice = New Item(NoticeID.Value)
                            dat.Data.Add(notice)
                        End If

                        ' -------------------------------------------
                        ' Add coding applicable for this Notice
                        ' -------------------------------------------
                        '=> EPM Deg
                        If epm.HasValue Then
                            ' Keeps the largest value per notice and band: EPM results of 0.5, 1.2
                            ' and 0.8 for the same notice leave epmDeg at 1.2. A result with only
                            ' a PFD value leaves epmDeg untouched, and the PFD check below follows
                            ' the same rule.
                            If Not notice.epmDeg.HasValue OrElse notice.epmDeg.Value < epm.Value Then
                                notice.epmDeg = epm.Value
                            End If
                        End If
                        If pfd.HasValue Then
                            If Not notice.pfdExc.HasValue OrElse notice.pfdExc.Value < pfd.Value Then
                                notice.pfdExc = pfd.Value
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' One affected notice in an SPS group; a value stays Nothing when no result for that notice
    ''' carried it.
    ''' </summary>
    <Serializable()> Public Class Item
        Implements IComparable(Of Item)

        Public NoticeID As Integer
        Public epmDeg As Single? = Nothing
        Public pfdExc As Single? = Nothing

        '=> Constructor
        Public Sub New(ByVal _NoticeID As Integer)
            NoticeID = _NoticeID
        End Sub

        '=> Return true if a comment is required for at least this notice
        Public Function RequireComment() As Boolean
            ' Fixed True: every SPS notice needs a comment, whatever its values.
            Return True
        End Function

        Public Function OptionalComment() As Boolean
            Return False
        End Function

        '=> Clone function
        Public Function Clone() As Item
            Dim res As New Item(NoticeID)
            res.epmDeg = epmDeg
            res.pfdExc = pfdExc

            Return res
        End Function

        '=> ICompareable interface
        Public Function CompareTo(ByVal other As Item) As Integer Implements IComparable(Of Item).CompareTo
            ' Orders by notice ID only, so items with equal IDs compare as equal regardless of
            ' their EPM and PFD values.
            Return NoticeID.CompareTo(other.NoticeID)
        End Function

    End Class

End Class
End Namespace
