Namespace Coordination
    ''' <summary>
    ''' Evaluates the formulas typed into the analysis input fields (the text after "="): numbers,
    ''' + - * / ^ (^ binds before a sign, as in Visual Basic), brackets, pi, e and the functions
    ''' sin cos tan asin acos atan sqrt abs exp ln log (base 10). Angles are in radians or degrees
    ''' as the mode says.
    ''' </summary>
    Public Class MathsParser
        Public Enum enumMode
            RAD
            DEG
        End Enum

        ''' <summary>
        ''' Set only on success; a failed call keeps the previous value.
        ''' </summary>
        Public result As Double
        Private ReadOnly mode As enumMode
        ''' <summary>
        ''' text and pos are the cursor shared by the recursive methods, so calls on one instance
        ''' must not overlap.
        ''' </summary>
        Private text As String
        Private pos As Integer

        Public Sub New(ByVal _mode As enumMode)
            mode = _mode
        End Sub

        ''' <summary>
        ''' True and result set when the whole expression reads as a finite number.
        ''' </summary>
        Public Function Evaluate(ByVal expression As String) As Boolean
            ' Removing spaces turns "sin 30" into the unknown name "sin30".
            text = expression.Replace(" ", "").ToLowerInvariant
            pos = 0
            Try
                Dim value As Double = Sum()
                ' Leftover text fails the whole expression; NaN or infinity, as from sqrt(-1),
                ' ln(0) or 1/0, also gives False.
                If pos <> text.Length OrElse Double.IsNaN(value) OrElse Double.IsInfinity(value) Then Return False
                result = value
                Return True
            Catch ex As FormatException
                Return False
            End Try
        End Function

        Private Function Peek() As Char
            ' The null char matches no operator, digit or letter, so every loop stops at the end.
            Return If(pos < text.Length, text(pos), ControlChars.NullChar)
        End Function

        ''' <summary>
        ''' The loop makes + and - left-associative: "8-3-2" gives (8-3)-2 = 3.
        ''' </summary>
        Private Function Sum() As Double
            Dim value As Double = Product()
            Do While Peek() = "+"c OrElse Peek() = "-"c
                pos += 1
                If text(pos - 1) = "+"c Then value += Product() Else value -= Product()
            Loop
            Return value
        End Function

        Private Function Product() As Double
            ' Operands come from Unary, so "2*-3" gives -6.
            Dim value As Double = Unary()
            Do While Peek() = "*"c OrElse Peek() = "/"c
                pos += 1
                If text(pos - 1) = "*"c Then value *= Unary() Else value /= Unary()
            Loop
            Return value
        End Function

        Private Function Power() As Double
            Dim value As Double = Atom()
            If Peek() = "^"c Then
                pos += 1
                ' Unary leads back here, so ^ is right-associative and takes a signed exponent:
                ' "2^3^2" gives 512, "2^-1" gives 0.5.
                Return Math.Pow(value, Unary())
            End If
            Return value
        End Function

        Private Function Unary() As Double
            ' The sign covers the power after it, so "-2^2" gives -4.
            If Peek() = "-"c Then pos += 1 : Return -Unary()
            If Peek() = "+"c Then pos += 1 : Return Unary()
            Return Power()
        End Function

        Private Function Atom() As Double
            If Peek() = "("c Then
                pos += 1
                Dim value As Double = Sum()
                If Peek() <> ")"c Then Throw New FormatException
                pos += 1
                Return value
            End If
            Dim start As Integer = pos
            If Char.IsDigit(Peek()) OrElse Peek() = "."c Then
                Do While Char.IsDigit(Peek()) OrElse Peek() = "."c
                    pos += 1
                Loop
                ' An e is an exponent only before a digit or sign, so "1e-3" is 0.001 and "2e"
                ' leaves the e unread.
                If Peek() = "e"c AndAlso pos + 1 < text.Length AndAlso (Char.IsDigit(text(pos + 1)) OrElse text(pos + 1) = "-"c OrElse text(pos + 1) = "+"c) Then
                    pos += 2
                    Do While Char.IsDigit(Peek())
                        pos += 1
                    Loop
                End If
                Return Double.Parse(text.Substring(start, pos - start), Globalization.CultureInfo.InvariantCulture)
            End If
            ' Letters and digits join, so "pi2" is one unknown name, not pi times 2.
            Do While Char.IsLetterOrDigit(Peek())
                pos += 1
            Loop
            Dim name As String = text.Substring(start, pos - start)
            Select Case name
                Case "pi" : Return Math.PI
                Case "e" : Return Math.E
            End Select
            ' Other names need a bracketed argument, which Atom then parses as a whole Sum; an
            ' empty name, as from "*5", fails here.
            If Peek() <> "("c Then Throw New FormatException
            Dim arg As Double = Atom()
            ' In DEG, sin(30) uses 30·π/180 and gives 0.5; asin(0.5) divides by π/180 and gives
            ' 30.
            Dim toRad As Double = If(mode = enumMode.DEG, Math.PI / 180, 1)
            Select Case name
                Case "sin" : Return Math.Sin(arg * toRad)
                Case "cos" : Return Math.Cos(arg * toRad)
                Case "tan" : Return Math.Tan(arg * toRad)
                Case "asin" : Return Math.Asin(arg) / toRad
                Case "acos" : Return Math.Acos(arg) / toRad
                Case "atan" : Return Math.Atan(arg) / toRad
                Case "sqrt" : Return Math.Sqrt(arg)
                Case "abs" : Return Math.Abs(arg)
                Case "exp" : Return Math.Exp(arg)
                Case "ln" : Return Math.Log(arg)
                Case "log" : Return Math.Log10(arg)
            End Select
            ' An unknown name fails only after its bracketed argument has been read.
            Throw New FormatException
        End Function
    End Class
End Namespace
