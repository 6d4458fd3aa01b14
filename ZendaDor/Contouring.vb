''' <summary>
''' Traces isolines of a gridded surface at one level and returns them as polylines. Generate first
''' runs Conrec, which splits each qualifying grid cell into four triangles around its averaged
''' centre. Conrec writes straight segments into two parallel lists of start and end points.
''' ConRecToContour then consumes those lists, chaining segments that share an endpoint into
''' polylines. Cells with a value at or above NullValue are left out, and the cancellation token is
''' checked only while chaining.
''' </summary>
Public Class Contouring
  Public x() As Double
  Public y() As Double
  Public z(,) As Double
  ''' <summary>
  ''' Cells whose largest corner value reaches this threshold are skipped, so missing data can be
  ''' marked with any value at or above it.
  ''' </summary>
  Public Property NullValue As Double = 1.0E+28

  ''' <summary>
  ''' Keeps the arrays by reference; z must have its first dimension over the x indices and its
  ''' second over the y indices.
  ''' </summary>
  Public Sub New(_x As Double(), _y As Double(), _z As Double(,))
    x = _x
    y = _y
    z = _z
  End Sub

  'Exécute le calcul des isolignes et retourne une liste de liste de segment, lui même de type PointF
  Public Function Generate(val As Double, ct As System.Threading.CancellationToken) As List(Of List(Of PointF))
    ' Conrec fills both lists in step: entry k of each list is the start and the end of segment k.
    Dim lstLineStart As New List(Of PointF)()
    Dim lstLineEnd As New List(Of PointF)()

    Conrec(z, x, y, val, lstLineStart, lstLineEnd)
    Return ConRecToContour(lstLineStart, lstLineEnd, ct)
  End Function


  ''' <summary>
  ''' Segments come out cell by cell, y rows from the top index down and x left to right; their
  ''' direction follows the case table, not a consistent side of the level.
  ''' </summary>
  Private Sub Conrec(z As Double(,), x As Double(), y As Double(), contourLevel As Double, ByRef lstLineStart As List(Of PointF), ByRef lstLineEnd As List(Of PointF))
    Dim Start_x As Double, Start_y As Double, End_x As Double, End_y As Double

    lstLineStart.Clear()
    lstLineEnd.Clear()

    Dim im, jm, mp, case_code As Integer
    Dim i, j, m As Integer

    Dim h As Double() = New Double(5) {}
    Dim sh As Integer() = New Integer(5) {}
    Dim xh As Double() = New Double(5) {}
    Dim yh As Double() = New Double(5) {}
    Dim null_value As Double = NullValue

    ' Corner offsets visited in the order (i,j), (i+1,j), (i+1,j+1), (i,j+1), giving corners 1 to
    ' 4 around the cell; slot 0 of h, xh and yh holds the centre.
    Dim sequence_i As Integer() = New Integer(4) {}
    Dim sequence_j As Integer() = New Integer(4) {}
    sequence_i(0) = 0
    sequence_i(1) = 1
    sequence_i(2) = 1
    sequence_i(3) = 0
    sequence_j(0) = 0
    sequence_j(1) = 0
    sequence_j(2) = 1
    sequence_j(3) = 1

    ' Indexed by sign plus one of corner m, the centre and the next corner. Codes 1 to 3 join two
    ' vertices lying exactly on the level, 4 to 6 join one such vertex to a crossing on the
    ' opposite edge, 7 to 9 join crossings on two edges, and 0 yields no segment.
    Dim case_value(3, 3, 3) As Integer

    case_value(0, 0, 0) = 0
    case_value(0, 0, 1) = 0
    case_value(0, 0, 2) = 8
    case_value(0, 1, 0) = 0
    case_value(0, 1, 1) = 2
    case_value(0, 1, 2) = 5
    case_value(0, 2, 0) = 7
    case_value(0, 2, 1) = 6
    case_value(0, 2, 2) = 9
    case_value(1, 0, 0) = 0
    case_value(1, 0, 1) = 3
    case_value(1, 0, 2) = 4
    case_value(1, 1, 0) = 1
    case_value(1, 1, 1) = 3
    case_value(1, 1, 2) = 1
    case_value(1, 2, 0) = 4
    case_value(1, 2, 1) = 3
    case_value(1, 2, 2) = 0
    case_value(2, 0, 0) = 9
    case_value(2, 0, 1) = 6
    case_value(2, 0, 2) = 7
    case_value(2, 1, 0) = 5
    case_value(2, 1, 1) = 2
    case_value(2, 1, 2) = 0
    case_value(2, 2, 0) = 8
    case_value(2, 2, 1) = 0
    case_value(2, 2, 2) = 0

    For j = UBound(y) - 1 To LBound(y) Step -1
      For i = LBound(x) To UBound(x) - 1
        Dim temp1 As Double = Math.Min(z(i, j), z(i, j + 1))
        Dim temp2 As Double = Math.Min(z(i + 1, j), z(i + 1, j + 1))
        Dim d_min As Double = Math.Min(temp1, temp2)
        temp1 = Math.Max(z(i, j), z(i, j + 1))
        temp2 = Math.Max(z(i + 1, j), z(i + 1, j + 1))
        Dim d_max As Double = Math.Max(temp1, temp2)
        ' The level must lie within the cell's corner range, and the null test uses the maximum,
        ' so one null corner excludes the whole cell. Example: corners 2, 5, 1e28 and 3 at level 4
        ' are skipped.
        If d_max >= contourLevel And d_min <= contourLevel And d_max < null_value Then
          ' Runs downward so corners 1 to 4 are set before slot 0 averages them into the centre
          ' value, placed at the cell midpoint.
          For m = 4 To 0 Step -1
            If m > 0 Then
              h(m) = z(i + sequence_i(m - 1), j + sequence_j(m - 1)) - contourLevel
              xh(m) = x(i + sequence_i(m - 1))
              yh(m) = y(j + sequence_j(m - 1))
            Else
              h(0) = 0.25 * (h(1) + h(2) + h(3) + h(4))
              xh(0) = 0.5 * (x(i) + x(i + 1))
              yh(0) = 0.5 * (y(j) + y(j + 1))
            End If
            ' Only signs pick the case; a value exactly at the level gets 0 and is treated as a
            ' vertex on the line.
            If h(m) > 0.0 Then
              sh(m) = 1
            ElseIf h(m) < 0.0 Then
              sh(m) = -1
            Else
              sh(m) = 0
            End If
          Next

          ' Each pass takes the triangle of corner m, the centre (jm = 0) and the next corner,
          ' wrapping from 4 back to 1.
          For m = 1 To 4
            im = m
            jm = 0
            If m <> 4 Then
              mp = m + 1
            Else
              mp = 1
            End If
            case_code = case_value(sh(im) + 1, sh(jm) + 1, sh(mp) + 1)
            Select Case case_code
              Case 1
                Start_x = xh(im)
                Start_y = yh(im)
                End_x = xh(jm)
                End_y = yh(jm)
              Case 2
                Start_x = xh(jm)
                Start_y = yh(jm)
                End_x = xh(mp)
                End_y = yh(mp)
              Case 3
                Start_x = xh(mp)
                Start_y = yh(mp)
                End_x = xh(im)
                End_y = yh(im)
              Case 4
                Start_x = xh(im)
                Start_y = yh(im)
                ' Linear zero crossing along an edge whose ends differ in sign, so the divisor is
                ' never zero. Example: h(jm) = -1 at x 0 and h(mp) = 3 at x 4 give (3*0 -
                ' (-1)*4)/(3 - (-1)) = 1.
                End_x = (h(mp) * xh(jm) - h(jm) * xh(mp)) / (h(mp) - h(jm))
                End_y = (h(mp) * yh(jm) - h(jm) * yh(mp)) / (h(mp) - h(jm))
              Case 5
                Start_x = xh(jm)
                Start_y = yh(jm)
                End_x = (h(im) * xh(mp) - h(mp) * xh(im)) / (h(im) - h(mp))
                End_y = (h(im) * yh(mp) - h(mp) * yh(im)) / (h(im) - h(mp))
              Case 6
                Start_x = xh(mp)
                Start_y = yh(mp)
                End_x = (h(jm) * xh(im) - h(im) * xh(jm)) / (h(jm) - h(im))
                End_y = (h(jm) * yh(im) - h(im) * yh(jm)) / (h(jm) - h(im))
              Case 7
                Start_x = (h(jm) * xh(im) - h(im) * xh(jm)) / (h(jm) - h(im))
                Start_y = (h(jm) * yh(im) - h(im) * yh(jm)) / (h(jm) - h(im))
                End_x = (h(mp) * xh(jm) - h(jm) * xh(mp)) / (h(mp) - h(jm))
                End_y = (h(mp) * yh(jm) - h(jm) * yh(mp)) / (h(mp) - h(jm))
              Case 8
                Start_x = (h(mp) * xh(jm) - h(jm) * xh(mp)) / (h(mp) - h(jm))
                Start_y = (h(mp) * yh(jm) - h(jm) * yh(mp)) / (h(mp) - h(jm))
                End_x = (h(im) * xh(mp) - h(mp) * xh(im)) / (h(im) - h(mp))
                End_y = (h(im) * yh(mp) - h(mp) * yh(im)) / (h(im) - h(mp))
              Case 9
                Start_x = (h(im) * xh(mp) - h(mp) * xh(im)) / (h(im) - h(mp))
                Start_y = (h(im) * yh(mp) - h(mp) * yh(im)) / (h(im) - h(mp))
                End_x = (h(jm) * xh(im) - h(im) * xh(jm)) / (h(jm) - h(im))
                End_y = (h(jm) * yh(im) - h(im) * yh(jm)) / (h(jm) - h(im))
              ' This triangle does not cross the level, so nothing is added.
              Case 0
                Continue For
            End Select

            ' Coordinates are narrowed to Single here, and ConRecToContour joins segments only
            ' where these Single values are exactly equal.
            lstLineStart.Add(New PointF(CSng(Start_x), CSng(Start_y)))
            lstLineEnd.Add(New PointF(CSng(End_x), CSng(End_y)))

          Next
        End If
      Next
    Next
  End Sub
  'Converti les lignes orphelines en contours
  Private Function ConRecToContour(lstLineStart As List(Of PointF), lstLineEnd As List(Of PointF), ct As System.Threading.CancellationToken) As List(Of List(Of PointF))
    Dim lstResultat As New List(Of List(Of PointF))()
    Dim lstCurrent As New List(Of PointF)()
    ' Seeds a polyline with the first segment and grows it at both ends until no remaining segment
    ' touches either end. It then starts another polyline from the first remaining segment. Each
    ' pass scans all remaining segments, so the work grows with the square of the segment count.
    If lstLineStart.Count > 0 AndAlso lstLineEnd.Count > 0 Then
      lstCurrent.Add(New PointF(lstLineStart(0).X, lstLineStart(0).Y))
      lstCurrent.Add(New PointF(lstLineEnd(0).X, lstLineEnd(0).Y))
      lstLineStart.RemoveAt(0)
      lstLineEnd.RemoveAt(0)
      Dim oldCount = New Integer?()
      While 0 < lstLineStart.Count
        ' A pass that neither attaches nor restarts removes nothing. If the count is unchanged
        ' since the last pass, this reports an error, empties the current polyline and stops
        ' chaining, leaving the other segments unused.
        If oldCount IsNot Nothing AndAlso oldCount = lstLineStart.Count Then
          Main.MessageBox(Nothing, "Contouring.ConRecToContour.LoopIssue", "Error Generating Line", frmMessage.enumMessage.typError, "There was an error generating the line.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
          lstCurrent.Clear()
          Exit While
        End If
        oldCount = New Integer?(lstLineStart.Count)
        ' Cancellation throws OperationCanceledException out of Generate, discarding the polylines
        ' built so far.
        ct.ThrowIfCancellationRequested()
        Dim noAdd As Boolean = True
        Dim index As Integer? = New Integer?()
        Dim indexEnd As Integer? = New Integer?()
        ' Finds a segment with an endpoint exactly equal to the polyline's first point; when
        ' several match, the highest index wins.
        For i = 0 To lstLineEnd.Count - 1
          If lstLineStart(i).X = lstCurrent(0).X Then
            If lstLineStart(i).Y = lstCurrent(0).Y Then
              index = New Integer?(i)
            End If
          End If
          If lstLineEnd(i).X = lstCurrent(0).X Then
            If lstLineEnd(i).Y = lstCurrent(0).Y Then
              indexEnd = New Integer?(i)
            End If
          End If
        Next

        ' A segment whose start touches the front has its end prepended, taking precedence over a
        ' match by end. At most one segment is attached per end per pass.
        If index.HasValue AndAlso indexEnd.HasValue Then
          noAdd = False
          lstCurrent.Insert(0, New PointF(lstLineEnd(index.Value).X, lstLineEnd(index.Value).Y))
          lstLineStart.RemoveAt(index.Value)
          lstLineEnd.RemoveAt(index.Value)
        ElseIf index.HasValue Then
          noAdd = False
          lstCurrent.Insert(0, New PointF(lstLineEnd(index.Value).X, lstLineEnd(index.Value).Y))
          lstLineStart.RemoveAt(index.Value)
          lstLineEnd.RemoveAt(index.Value)
        ElseIf indexEnd.HasValue Then
          noAdd = False
          ' The matched segment is reversed, so its start becomes the new front point.
          lstCurrent.Insert(0, New PointF(lstLineStart(indexEnd.Value).X, lstLineStart(indexEnd.Value).Y))
          lstLineStart.RemoveAt(indexEnd.Value)
          lstLineEnd.RemoveAt(indexEnd.Value)
        End If

        index = New Integer?()
        indexEnd = New Integer?()
        ' The same search against the last point runs after the front step may already have shrunk
        ' the lists.
        For i = 0 To lstLineEnd.Count - 1
          If lstLineStart(i).X = lstCurrent(lstCurrent.Count - 1).X Then
            If lstLineStart(i).Y = lstCurrent(lstCurrent.Count - 1).Y Then
              index = New Integer?(i)
            End If
          End If
          If lstLineEnd(i).X = lstCurrent(lstCurrent.Count - 1).X Then
            If lstLineEnd(i).Y = lstCurrent(lstCurrent.Count - 1).Y Then
              indexEnd = New Integer?(i)
            End If
          End If
        Next

        If index.HasValue AndAlso indexEnd.HasValue Then
          noAdd = False
          lstCurrent.Insert(lstCurrent.Count, New PointF(lstLineEnd(index.Value).X, lstLineEnd(index.Value).Y))
          lstLineStart.RemoveAt(index.Value)
          lstLineEnd.RemoveAt(index.Value)
        ElseIf index.HasValue Then
          noAdd = False
          lstCurrent.Insert(lstCurrent.Count, New PointF(lstLineEnd(index.Value).X, lstLineEnd(index.Value).Y))
          lstLineStart.RemoveAt(index.Value)
          lstLineEnd.RemoveAt(index.Value)
        ElseIf indexEnd.HasValue Then
          noAdd = False
          lstCurrent.Insert(lstCurrent.Count, New PointF(lstLineStart(indexEnd.Value).X, lstLineStart(indexEnd.Value).Y))
          lstLineStart.RemoveAt(indexEnd.Value)
          lstLineEnd.RemoveAt(indexEnd.Value)
        End If
        ' Neither end grew, so the polyline is complete; the loop condition guarantees a segment
        ' remains to seed the next one.
        If noAdd Then
          lstResultat.Add(lstCurrent)
          lstCurrent = New List(Of PointF)()
          lstCurrent.Add(New PointF(lstLineStart(0).X, lstLineStart(0).Y))
          lstCurrent.Add(New PointF(lstLineEnd(0).X, lstLineEnd(0).Y))
          lstLineStart.RemoveAt(0)
          lstLineEnd.RemoveAt(0)
        End If
      End While
      ' The polyline still under construction is added after the loop, including when the error
      ' path emptied it.
      lstResultat.Add(lstCurrent)
    End If
    Return lstResultat
  End Function
  ''' <summary>
  ''' Exception type that carries only a message and is marked serializable.
  ''' </summary>
  <Serializable()>
  Public Class ContourException
    Inherits Exception
    Public Sub New(message As String)
      MyBase.New(message)
    End Sub
  End Class

End Class
