''' <summary>
''' Represents a frequency range as two Long edges in hertz, offering unit conversion to Hz, kHz,
''' MHz or GHz and range arithmetic: overlap, containment, intersection and subtraction. The two
''' private Convert overloads are where units change: one divides stored hertz for display, the
''' other scales parsed text into hertz for the string constructor. Except(Frequencies) subtracts
''' many bands by applying the single-range Except repeatedly, and CompareTo orders ranges by lower
''' edge, then upper edge.
''' </summary>
<Serializable()> Public Class Frequency
    Implements IComparable(Of Frequency)


    Public Enum enumType As Byte
        Hz
        kHz
        MHz
        GHz
        ' Frequencies held in MHz, as in the freq table.
    End Enum

    ''' <summary>
    ''' Value is in hertz; the (Long, Long) constructor clamps Max to it and FullRange spans up to
    ''' it, but the string constructor does not clamp.
    ''' </summary>
    Public Shared UpperBound As Long = 275000000000 '  275 GHz

    ''' <summary>
    ''' Both edges are stored in hertz, since Convert divides by 1,000,000 to report MHz.
    ''' </summary>
    Public Min As Long
    Public Max As Long

    Public ReadOnly Property Minimum(Optional ByVal type As enumType = enumType.MHz) As Decimal
        Get
            Return Convert(Min, type)
        End Get
    End Property
    Public ReadOnly Property Maximum(Optional ByVal type As enumType = enumType.MHz) As Decimal
        Get
            Return Convert(Max, type)
        End Get
    End Property
    ''' <summary>
    ''' f(type) reads the lower edge, as Minimum(type).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal type As enumType) As Decimal
        Get
            Return Minimum(type)
        End Get
    End Property
    Public ReadOnly Property Assigned(Optional ByVal type As enumType = enumType.MHz) As Decimal
        Get
            ' (Max + Min) / 2 is a Double, and CType to Long rounds halves to even, so Min 1 and
            ' Max 4 give 2.5, which becomes 2 Hz.
            Return Convert(CType((Max + Min) / 2, Long), type)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to kHz unlike the other properties, so Min 10,000,000 and Max 10,036,000 report 36.
    ''' </summary>
    Public ReadOnly Property Bandwidth(Optional ByVal type As enumType = enumType.kHz) As Decimal
        Get
            Return Convert(Max - Min, type)
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal obj As Frequency)
        Me.Min = obj.Min
        Me.Max = obj.Max
    End Sub

    Public Sub New(ByVal minFreq As Long, ByVal maxFreq As Long)
        Me.Min = minFreq
        Me.Max = System.Math.Min(maxFreq, UpperBound)
    End Sub

    ''' <summary>
    ''' Replacing "." with the culture's separator lets CDec, which parses with the current culture,
    ''' read "10.7" as 10.7 in any culture, so typ MHz stores 10,700,000 Hz.
    ''' </summary>
    Public Sub New(ByVal minFreqMHz As String, ByVal maxFreqMHz As String, Optional ByVal typ As enumType = enumType.MHz)
        Me.Min = Convert(Replace(minFreqMHz, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), typ)
        Me.Max = Convert(Replace(maxFreqMHz, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), typ)
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is Frequency Then
            With CType(obj, Frequency)
                If .Min = Me.Min And .Max = Me.Max Then
                    Return True
                End If
            End With
            Return False
        Else
            Return MyBase.Equals(obj)
        End If
    End Function

    Public Overrides Function ToString() As String
        Return Me.Minimum(Frequency.enumType.MHz) & " - " & Me.Maximum(Frequency.enumType.MHz) & " MHz"
    End Function

    Public Function IsOverlap(ByVal obj As Frequency) As Boolean
        ' Comparisons are strict, so ranges that only touch, such as 1–2 and 2–3, do not overlap,
        ' while Contains includes both edges.
        If obj.Min < Me.Max AndAlso obj.Max > Me.Min Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Contains(ByVal freq As Long) As Boolean
        If freq >= Me.Min AndAlso freq <= Me.Max Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when the ranges do not overlap.
    ''' </summary>
    Public Function Intersect(ByVal obj As Frequency) As Frequency
        If Me.IsOverlap(obj) Then
            Return New Frequency(Math.Max(obj.Min, Me.Min), Math.Min(obj.Max, Me.Max))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Me 10–30 minus 15–25 gives 10–15 and 25–30; Me 10–20 minus 15–25 gives 10–15; Me 15–30 minus
    ''' 10–25 gives 25–30. A range fully covered by obj gives an empty list, and a range that does
    ''' not overlap obj gives a copy of itself.
    ''' </summary>
    Public Function Except(ByVal obj As Frequency) As List(Of Frequency)
        Dim l As New List(Of Frequency)

        If Me.IsOverlap(obj) Then
            If Me.Min < obj.Min Then
                If Me.Max < obj.Max Then
                    l.Add(New Frequency(Me.Min, obj.Min))
                Else
                    If Me.Min <> obj.Min Then l.Add(New Frequency(Me.Min, obj.Min))
                    If Me.Max <> obj.Max Then l.Add(New Frequency(obj.Max, Me.Max))
                End If
            ElseIf Me.Max > obj.Max Then
                l.Add(New Frequency(obj.Max, Me.Max))
            End If
        Else
            l.Add(New Frequency(Me.Min, Me.Max))
        End If

        Return l
    End Function

    Public Function Except(ByVal f As Frequencies) As List(Of Frequency)
        Dim result As New List(Of Frequency)
        result.Add(New Frequency(Me.Min, Me.Max))

#Region "faster version"

        ' Each band is subtracted from every remaining piece, and the pieces are passed through
        ' Frequencies and read back from its Data before the next band is applied.
        For Each f1 As Frequency In f.Data
            Dim t As New List(Of Frequency)
            For Each f2 As Frequency In result
                t.AddRange(f2.Except(f1))
            Next
            result = New List(Of Frequency)(New Frequencies(t, True, 0).Data)
        Next
        Return result

#End Region

    End Function

    Public Function CompareTo(ByVal other As Frequency) As Integer Implements IComparable(Of Frequency).CompareTo
        ' Nothing compares as equal, returning 0 rather than sorting first or last.
        If other Is Nothing Then Return 0
        If Me.Min < other.Min Then
            Return -1
        ElseIf Me.Min = other.Min Then
            If Me.Max < other.Max Then
                Return -1
            ElseIf Me.Max = other.Max Then
                Return 0
            Else
                Return 1
            End If
        Else
            Return 1
        End If
    End Function

    Public Shared Function FreqTypeToString(ByVal typ As enumType) As String
        Select Case typ
            Case enumType.Hz
                Return "Hz"
            Case enumType.kHz
                Return "kHz"
            Case enumType.MHz
                Return "MHz"
            Case enumType.GHz
                Return "GHz"
            Case Else
                Throw New Exception("Unknown frequency type")
        End Select
    End Function

    Public Function Clone() As Frequency
        Return New Frequency(Min, Max)
    End Function

    Public Shared Function FullRange() As Frequency
        Return New Frequency(0, Frequency.UpperBound)
    End Function

    Private Function Convert(ByVal val As Long, ByVal type As enumType) As Decimal
        Select Case type
            Case enumType.Hz
                Return val
            Case enumType.kHz
                Return val / 1000
            Case enumType.MHz
                Return val / 1000000
            Case enumType.GHz
                Return val / 1000000000
            Case Else
                Throw New Exception("Unknown frequency conversion type")
        End Select
    End Function

    Private Function Convert(ByVal val As String, ByVal type As enumType) As Long
        Select Case type
            Case enumType.Hz
                Return CDec(val) * 1
            Case enumType.kHz
                Return CDec(val) * 1000
            Case enumType.MHz
                Return CDec(val) * 1000000
            Case enumType.GHz
                Return CDec(val) * 1000000000

            Case Else
                Throw New Exception("Unknown frequency conversion type")
        End Select
    End Function

End Class
