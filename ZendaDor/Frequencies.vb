''' <summary>
''' Frequencies holds a list of Frequency ranges and offers set operations on it: union,
''' intersection, difference and overlap tests. Each set operation builds a flat list of ranges and
''' hands it to the merging constructor, which deduplicates, sorts and joins touching ranges into a
''' new instance carrying this instance's gap. FrequencyBands keeps a sorted list of named Band
''' entries. It can load them from a delimited text file, and it finds bands by name or by overlap
''' with a Frequency or Frequencies, converting each Band to a Frequency for the test.
''' </summary>
<Serializable()> Public Class Frequencies
    ''' <summary>
    ''' Public and replaceable: Merge and SortAndRemoveDuplicates assign a new list rather than
    ''' editing the old one in place.
    ''' </summary>
    Public Data As New List(Of Frequency)
    ''' <summary>
    ''' Extra distance two ranges may be apart and still be joined by Merge; zero joins only ranges
    ''' that overlap or touch.
    ''' </summary>
    Private iGap As Long = 0

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The caller's list is copied, so Merge reorders only the copy; the Frequency objects
    ''' themselves are shared until Merge rebuilds them.
    ''' </summary>
    Public Sub New(lst As List(Of Frequency), blnMerge As Boolean, Optional ignoreGap As Long = 0)
        iGap = ignoreGap
        Data = New List(Of Frequency)(lst)
        If blnMerge = True Then
            Merge()
        End If
    End Sub

    Public Shared Function FullRange() As Frequencies
        Dim freqs As New Frequencies
        freqs.Data.Add(New Frequency(0, Frequency.UpperBound))
        Return freqs
    End Function

    Public Sub SortAndRemoveDuplicates()
        ' RemoveDuplicates also drops Nothing entries, so Sort never sees them.
        Data = RemoveDuplicates(Of Frequency)(Data)
        Data.Sort()
    End Sub

    Public Function Add(min As Long, max As Long) As Frequency
        Dim newFreq = New Frequency(min, max)
        Data.Add(newFreq)
        Return newFreq
    End Function

    Public Sub Add(lst As Frequencies)
        For Each f In lst.Data
            Data.Add(New Frequency(f))
        Next
    End Sub

    Public Function Bandwidth(Optional type As Frequency.enumType = Frequency.enumType.kHz) As Decimal
        Dim ret As Decimal = 0
        ' An empty or missing list yields 0 rather than an error.
        If Data Is Nothing OrElse Data.Count = 0 Then Return ret

        For Each f In Data
            ret += f.Bandwidth(type)
        Next

        Return ret
    End Function

    Public Function Average(Optional type As Frequency.enumType = Frequency.enumType.MHz) As Decimal
        Dim avg As Decimal = 0
        If Data Is Nothing OrElse Data.Count = 0 Then Return avg

        For Each f In Data
            ' Each range counts once regardless of width, so this is an unweighted mean of
            ' per-range values.
            avg += f.Assigned(type)
        Next

        Return avg / Data.Count
    End Function

    Public Function Maximum(Optional type As Frequency.enumType = Frequency.enumType.MHz) As Decimal
        ' Nullable start lets the first range seed the result without needing a sentinel value.
        Dim iMax As Decimal? = Nothing
        For Each f In Data
            If iMax Is Nothing OrElse f.Maximum(type) > iMax Then iMax = f.Maximum(type)
        Next
        Return CDec(iMax)
    End Function

    Public Function Minimum(Optional type As Frequency.enumType = Frequency.enumType.MHz) As Decimal
        Dim iMin As Decimal? = Nothing
        For Each f In Data
            If iMin Is Nothing OrElse f.Minimum(type) < iMin Then iMin = f.Minimum(type)
        Next
        Return CDec(iMin)
    End Function

    Public Function IsEmpty() As Boolean
        Return Data.Count = 0
    End Function

    Public Function Union(f As Frequencies) As Frequencies
        Dim lst As New List(Of Frequency)
        For Each fr In Data
            lst.Add(fr)
        Next
        For Each ff In f.Data
            lst.Add(ff)
        Next
        ' Both inputs are only concatenated here; the merging constructor does the real union,
        ' using this instance's gap, not the argument's.
        Return New Frequencies(lst, True, iGap)
    End Function

    Public Function Union(f As Frequency) As Frequencies
        Dim lst As New List(Of Frequency)
        For Each v In Data
            lst.Add(v)
        Next
        lst.Add(f)
        Return New Frequencies(lst, True, iGap)
    End Function

    Public Function Intersect(f As Frequencies) As Frequencies
        Dim lst As New List(Of Frequency)
        For Each v In Data
            For Each vv In f.Data
                ' Every pair is intersected, so n by m ranges give n times m results; Nothing
                ' results are later discarded by Merge.
                lst.Add(v.Intersect(vv))
            Next
        Next
        Return New Frequencies(lst, True, iGap)
    End Function

    Public Function Intersect(f As Frequency) As Frequencies
        Dim lst As New List(Of Frequency)
        For Each v In Data
            lst.Add(v.Intersect(f))
        Next
        Return New Frequencies(lst, True, iGap)
    End Function

    Public Function Except(f As Frequencies) As Frequencies
        Dim lst As New List(Of Frequency)
        For Each v In Data
            ' Each range contributes whatever pieces of it survive subtracting the argument,
            ' possibly none.
            lst.AddRange(v.Except(f))
        Next
        Return New Frequencies(lst, True, iGap)
    End Function

    Public Function Except(f As Frequency) As Frequencies
        Dim lst As New List(Of Frequency)
        For Each v In Data
            lst.AddRange(v.Except(f))
        Next
        Return New Frequencies(lst, True, iGap)
    End Function

    ''' <summary>
    ''' Stops at the first overlapping pair found; either side being empty gives False.
    ''' </summary>
    Public Function IsOverlap(f As Frequencies) As Boolean
        For Each v In Data
            For Each vv In f.Data
                If v.IsOverlap(vv) Then Return True
            Next
        Next
        Return False
    End Function

    Public Function IsOverlap(f As Frequency) As Boolean
        For Each v In Data
            If v.IsOverlap(f) Then Return True
        Next
        Return False
    End Function

    Public Function Clone() As Frequencies
        Dim ret As New Frequencies
        For Each f In Data
            ret.Data.Add(f.Clone)
        Next
        ' The gap is copied so later unions on the clone merge the same way.
        ret.iGap = iGap
        Return ret
    End Function

    Public Overloads Overrides Function Equals(obj As Object) As Boolean
        If TypeOf (obj) Is Frequencies Then
            Dim f As Frequencies = obj
            ' Comparison is positional, so the same ranges in a different order are unequal; lists
            ' are usually sorted by Merge, which makes this reliable.
            If Data Is Nothing AndAlso f.Data Is Nothing Then
                Return True
            ElseIf Data IsNot Nothing AndAlso f.Data IsNot Nothing AndAlso Data.Count = f.Data.Count Then
                For i = 0 To Data.Count - 1
                    If Data(i).Equals(f.Data(i)) = False Then Return False
                Next
                Return True
            Else
                Return False
            End If
        End If
        ' Non-Frequencies arguments fall back to Object equality.
        Return MyBase.Equals(obj)
    End Function

    Private Sub Merge()
        Dim lstNew As New List(Of Frequency)

        Data = RemoveDuplicates(Of Frequency)(Data)
        ' The sweep below only joins correctly when Sort orders ranges by ascending Min, since it
        ' compares each range only with the last one kept.
        Data.Sort()

        Dim iLastMin As Long? = Nothing
        Dim iLastMax As Long? = Nothing
        For Each f In Data
            If f Is Nothing Then Continue For
            If iLastMin IsNot Nothing AndAlso iLastMax IsNot Nothing Then
                ' Example with gap 0: [10,20], [15,30], [40,50] gives [10,30], [40,50], because 15
                ' is not above 20 while 40 is above 30. With gap 10, 40 is not above 40, so all
                ' three join into [10,50].
                If f.Min > iLastMax + iGap Then
                    lstNew.Add(New Frequency(f.Min, f.Max))
                    iLastMin = f.Min
                    iLastMax = f.Max
                ElseIf f.Max > iLastMax Then
                    ' Edits the new copy made when that range was added, so the caller's Frequency
                    ' objects are never changed.
                    lstNew(lstNew.Count - 1).Max = f.Max
                    iLastMax = f.Max
                End If
            Else
                lstNew.Add(New Frequency(f.Min, f.Max))
                iLastMin = f.Min
                iLastMax = f.Max
            End If
        Next

        Data.Clear()
        Data = New List(Of Frequency)(lstNew)
    End Sub

    Private Function RemoveDuplicates(Of T)(lst As List(Of T)) As List(Of T)
        Dim lstNew As New List(Of T)
        For Each v In lst
            ' Contains uses the type's Equals, so ranges that are equal but distinct objects count
            ' as duplicates.
            If v IsNot Nothing AndAlso lstNew.Contains(v) = False Then
                lstNew.Add(v)
            End If
        Next
        Return lstNew
    End Function

End Class

<Serializable()> Public Class FrequencyBands
    Implements IEquatable(Of FrequencyBands)

    Public Bands As New List(Of Band)

    Public Sub New()

    End Sub

    Public Sub New(lstBands As List(Of Band))
        ' Sorts the caller's list in place and keeps that same list, so later changes by either
        ' side are shared.
        lstBands.Sort()
        Bands = lstBands
    End Sub

    Public Sub ImportFromFile(Optional strFileName As String = "")
        ' Existing bands are cleared before the file opens, so a failed read leaves the list
        ' empty.
        Bands.Clear()
        Using re As New System.IO.StreamReader(strFileName)
            Dim strContents As String = re.ReadToEnd
            For Each strLine In Split(strContents, vbCrLf)
                ' Lines starting with an apostrophe are comments and are skipped.
                If strLine.Length > 0 AndAlso strLine.Substring(0, 1) <> "'" Then
                    ' The delimiter follows the current culture's list separator, and TryParse
                    ' below also uses current-culture number format.
                    Dim arrData() = Split(strLine, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
                    Dim dblStart As Double
                    Dim dblStop As Double
                    ' Expects name, start and stop as the first three fields; shorter lines or
                    ' unparsable numbers are silently ignored.
                    If arrData.Length > 2 AndAlso Double.TryParse(arrData(1), dblStart) AndAlso Double.TryParse(arrData(2), dblStop) Then
                        ' Values are scaled by 1,000,000 and truncated to Long, e.g.
                        ' "Band;3.3;3.8" gives start 3300000000 and stop 3800000000 (with ';' as
                        ' separator).
                        Dim lngStart As Long = dblStart * 1000000.0
                        Dim lngStop As Long = dblStop * 1000000.0
                        Bands.Add(New Band(arrData(0), lngStart, lngStop))
                    End If
                End If
            Next
        End Using
    End Sub

    Public Function RetrieveBands(startFreq As String, stopFreq As String) As List(Of Band)
        ' Both strings are read as MHz values by the Frequency constructor.
        Return RetrieveBands(New Frequency(startFreq, stopFreq, Frequency.enumType.MHz))
    End Function

    Public Function RetrieveBands(f As Frequency) As List(Of Band)
        Dim lstBand As New List(Of Band)
        For Each d In Bands
            If f.IsOverlap(d.ToFrequency) Then
                lstBand.Add(d)
            End If
        Next
        Return lstBand
    End Function

    Public Function RetrieveBands(f As Frequencies) As List(Of Band)
        Dim lstBand As New List(Of Band)
        For Each d In Bands
            ' Each band is wrapped in a one-range Frequencies so the set-level overlap test can be
            ' reused; the gap is 0 here.
            If f.IsOverlap(New Frequencies(New List(Of Frequency) From {d.ToFrequency}, True)) Then
                lstBand.Add(d)
            End If
        Next
        Return lstBand
    End Function

    Public Function RetrieveBand(strName As String) As Frequency
        For Each d In Bands
            ' Returns the first name match only, as a plain range without the name; Nothing when
            ' none matches.
            If d.Name = strName Then Return d.ToFrequency
        Next
        Return Nothing
    End Function

    Public Function Equals(other As FrequencyBands) As Boolean Implements IEquatable(Of FrequencyBands).Equals
        ' Order-sensitive like Frequencies.Equals; bands from the list constructor are sorted, but
        ' ImportFromFile does not sort.
        If Bands.Count = other.Bands.Count Then
            For i = 0 To Bands.Count - 1
                If Not Bands(i).Equals(other.Bands(i)) Then Return False
            Next
        Else
            Return False
        End If
        Return True
    End Function

    <Serializable()> Public Class Band
        Implements IComparable(Of Band)
        Implements IComparable
        Implements IEquatable(Of Band)

        Public Name As String = "New Frequency Band"
        Public startFreq As Long = 3300000000
        Public stopFreq As Long = 7050000000

        Public Sub New()

        End Sub

        Public Sub New(strName As String, startF As Long, stopF As Long)
            Name = strName
            startFreq = startF
            stopFreq = stopF
        End Sub

        Public Function ToFrequency() As Frequency
            Return New Frequency(startFreq, stopFreq)
        End Function

        Public Function Clone() As Band
            Return New Band(Name, startFreq, stopFreq)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function

        Public Function CompareTo(other As Band) As Integer Implements IComparable(Of Band).CompareTo
            ' Ordering is delegated entirely to the Frequency comparison of the band's range; the
            ' name plays no part.
            Return ToFrequency.CompareTo(other.ToFrequency)
        End Function

        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            If TypeOf obj Is Band Then
                Return CompareTo(DirectCast(obj, Band))
            Else
                ' Any non-Band, including Nothing, sorts before this band.
                Return -1
            End If
        End Function

        Public Overloads Function Equals(other As Band) As Boolean Implements IEquatable(Of Band).Equals
            If Name = other.Name AndAlso startFreq = other.startFreq AndAlso stopFreq = other.stopFreq Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Overloads Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is Band Then
                Return Equals(DirectCast(obj, Band))
            Else
                Return False
            End If
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' Hashing on Name alone agrees with Equals, since equal bands always share a name.
            Return Name.GetHashCode
        End Function

    End Class

End Class
