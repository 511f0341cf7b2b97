Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Evaluates the arithmetic the distance and angle fields accept: numbers with decimals, + - * /,
''' signs and parentheses. Bad input throws a FormatException.
''' </summary>
Public Class FloatMathApp
    ''' <summary>
    ''' sExpr and iPos are shared by all the parse functions, so one instance must not evaluate two
    ''' expressions at once; each EvalNumExpr call resets both.
    ''' </summary>
    Private sExpr As String
    Private iPos As Integer

    ''' <summary>
    ''' Evaluates iLength characters of expr from iStart; an iLength of 0 takes the rest.
    ''' </summary>
    Public Function EvalNumExpr(ByVal expr As String, ByVal iStart As Integer, ByVal iLength As Integer) As Double
        If expr Is Nothing Then Throw New FormatException("No expression.")
        ' Spaces are removed first, so "(2 + 3) * 4" is read as "(2+3)*4"; an iStart or iLength
        ' beyond expr makes Substring throw its own exception rather than a FormatException.
        sExpr = If(iLength > 0, expr.Substring(iStart, iLength), expr.Substring(iStart)).Replace(" ", "")
        iPos = 0
        Dim dRet As Double = ParseSum()
        ' Text left over after a complete sum is rejected here, so "2)" parses 2 and then throws
        ' on the ")".
        If iPos < sExpr.Length Then Throw New FormatException("Unexpected '" & sExpr(iPos) & "' in " & expr)
        Return dRet
    End Function

    Private Function ParseSum() As Double
        Dim dRet As Double = ParseProduct()
        ' Terms fold left to right, so "8-2-1" is (8-2)-1 = 5; products bind tighter because each
        ' term comes from ParseProduct.
        While iPos < sExpr.Length AndAlso (sExpr(iPos) = "+"c OrElse sExpr(iPos) = "-"c)
            iPos += 1
            If sExpr(iPos - 1) = "+"c Then
                dRet += ParseProduct()
            Else
                dRet -= ParseProduct()
            End If
        End While
        Return dRet
    End Function

    Private Function ParseProduct() As Double
        Dim dRet As Double = ParseFactor()
        While iPos < sExpr.Length AndAlso (sExpr(iPos) = "*"c OrElse sExpr(iPos) = "/"c)
            iPos += 1
            If sExpr(iPos - 1) = "*"c Then
                dRet *= ParseFactor()
            Else
                ' Division follows Double rules, so a zero divisor gives infinity or NaN instead
                ' of an exception.
                dRet /= ParseFactor()
            End If
        End While
        Return dRet
    End Function

    Private Function ParseFactor() As Double
        If iPos >= sExpr.Length Then Throw New FormatException("Missing number in " & sExpr)
        ' Unary signs recurse, so "--2" gives 2 and "-(0.5+1)" gives -1.5.
        Select Case sExpr(iPos)
            Case "+"c
                iPos += 1
                Return ParseFactor()
            Case "-"c
                iPos += 1
                Return -ParseFactor()
            Case "("c
                iPos += 1
                Dim dRet As Double = ParseSum()
                If iPos >= sExpr.Length OrElse sExpr(iPos) <> ")"c Then Throw New FormatException("Missing ')' in " & sExpr)
                iPos += 1
                Return dRet
        End Select
        ' A number: digits with an optional decimal part and exponent, as Double.ToString writes.
        Dim m As Match = Regex.Match(sExpr.Substring(iPos), "^(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?")
        ' For "(2+)" the error comes from here: after the "+" a factor must start, but the match
        ' meets ")".
        If Not m.Success Then Throw New FormatException("Unexpected '" & sExpr(iPos) & "' in " & sExpr)
        iPos += m.Length
        Return Double.Parse(m.Value, CultureInfo.InvariantCulture)
    End Function
End Class
