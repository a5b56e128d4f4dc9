' Extracts the divisor operands from an arithmetic expression string. GetDivisors strips
' whitespace, visits every '/' in turn and hands the text after it to GetSubDivisor. GetSubDivisor
' cuts out the single operand that follows: a parenthesised group, or the run of characters up to
' the next operator or closing parenthesis.
Namespace Formulas

    Public Class ParseExpression

        ''' <summary>
        '''     Takes the expression and returns a list of divisors.
        '''     Returns null in the case of an invalid expression.
        ''' </summary>
        Public Shared Function GetDivisors(ByVal expression As String) As List(Of String)
            Dim divisors As List(Of String) = Nothing
            ' The result is Nothing, not an empty list, for a Nothing expression or one with no
            ' slash. Otherwise a list is returned, and it may be empty, as for "a/".
            If expression IsNot Nothing AndAlso expression.IndexOf("/") > -1 Then

                divisors = New List(Of String)

                Dim idx As Integer
                Dim searchString As String = String.Empty

                ' Whitespace is removed first so that "a / b" and "a/b" give the same operand and
                ' a space never ends one.
                For Each c As Char In expression.ToCharArray
                    If Not Char.IsWhiteSpace(c) Then
                        searchString &= c.ToString
                    End If
                Next

                idx = -1
                Do
                    ' Each search restarts one past the previous slash, so slashes inside a
                    ' parenthesised divisor are visited too: "a/(b/c)" yields "(b/c)" and then
                    ' "c".
                    idx = searchString.IndexOf("/", idx + 1)
                    If idx > -1 Then
                        ' A slash at the very end is skipped, so GetSubDivisor never receives an
                        ' empty string.
                        If searchString.Length > idx + 1 Then
                            Dim divisor As String
                            divisor = GetSubDivisor(searchString.Substring(idx + 1))
                            If divisor IsNot Nothing Then
                                divisors.Add(divisor)
                            End If
                        End If
                    End If
                Loop While idx > -1
            End If
            Return divisors
        End Function

        ''' <summary>
        '''     Handles parsing.
        ''' </summary>
        ''' <param name="text">substring to search include operational delim</param>
        ''' <returns>valid substring or Nothing</returns>
        Private Shared Function GetSubDivisor(ByVal text As String) As String

            Dim openParen As Integer
            Dim subDivisor As String = Nothing

            'Get our open paren
            openParen = text.IndexOf("("c)

            'Determine the end of our sub expression
            Dim operationalDelim As Integer

            ' The first operator or ')' marks where a plain operand ends. A value of -1 means the
            ' operand runs to the end of text.
            operationalDelim = text.IndexOfAny(New Char() {"/"c, "*"c, "-"c, "+"c, ")"c})

            ' Depth counting starts at the first character and stops once the depth is back to
            ' zero, so "(b+c)*d" gives idx 5 and "(b+c)". When text does not begin with '(', the
            ' loop stops after one character: "f(x)+1" gives "f". Unbalanced text returns the
            ' whole string.
            If openParen > -1 AndAlso (openParen < operationalDelim OrElse operationalDelim = -1) Then
                Dim parenCount As Integer = 0
                Dim idx As Integer = 0

                For Each c As Char In text.ToCharArray
                    If c = "("c Then
                        parenCount += 1
                    ElseIf c = ")"c Then
                        parenCount -= 1
                    End If
                    idx += 1
                    If parenCount = 0 Then Exit For
                Next
                subDivisor = text.Substring(0, idx)
            ElseIf operationalDelim > -1 AndAlso (operationalDelim < openParen OrElse openParen = -1) Then
                ' A delimiter at position 0, as in "-b" from "a/-b", leaves the result Nothing, so
                ' no divisor is recorded for that slash.
                If operationalDelim > 0 Then subDivisor = text.Substring(0, operationalDelim)
            Else
                ' With no parenthesis and no delimiter, the rest of the text is the operand, for
                ' example "e".
                If text.Length > 0 Then subDivisor = text
            End If

            Return subDivisor

        End Function

    End Class

End Namespace
